' Handles the order lines (Comandas rows) of a table (Mesa): listing, adding, editing, moving,
' deleting, splitting and repeating them, printing their tickets through Crystal Reports, and
' keeping the Mesas totals in step. Most editing methods follow the same path:
' ChecaMismoEstatusMesa confirms the table still has the status and cheque number the caller saw,
' ProductoNoModificado confirms the row still holds the caller's values, and
' ChecaSiHayQueCancelarCheque either blocks the change with -1 or names the table to use. The
' change is then written with SQL, and SumaMesa recomputes the table's totals. The instance fields
' conn, cmd and r are shared by most methods, while helpers that may run during another query open
' their own connections. Lines are inserted with QueHizo 0; ImprimeComanda prints those lines and
' marks them 6, which also makes TraeNumeroDeComanda start a new ticket number for the next line.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Drawing.Printing

Namespace BLL
''' <summary>
''' Each instance serves both as the service object for the methods below and, through EstaComanda,
''' as one order line in the list that the default property returns.
''' </summary>
Public Class Comandas

    ''' <summary>
    ''' Estructura que describe a cada producto en la Comanda
    ''' </summary>
    Public Structure SComanda
        Dim IdMesa As Integer
        ''' <summary>
        ''' Identity of the row in Comandas. It is 0 for a line not yet saved, which
        ''' ProductoNoModificado lets through and BorraProducto refuses.
        ''' </summary>
        Dim IdComanda As Integer
        ''' <summary>
        ''' Ticket number shared by the unsent lines of a table, as assigned by TraeNumeroDeComanda.
        ''' </summary>
        Dim NumComanda As Integer
        Dim IdProducto As Integer
        Dim NomProducto As String
        ''' <summary>
        ''' Can be negative; inserts and edits with a negative quantity are also logged in
        ''' CancelacionComandas.
        ''' </summary>
        Dim Cantidad As Double
        Dim Precio As Double
        ''' <summary>
        ''' Line total. IVA is derived from it, and on insert Precio falls back to Monto / Cantidad
        ''' when no price is given.
        ''' </summary>
        Dim Monto As Double
        Dim Descuento As Double
        ''' <summary>
        ''' Free text. ProductoNoModificado compares it with its line breaks normalised to '|'.
        ''' </summary>
        Dim Modificadores As String
        ''' <summary>
        ''' Compared exactly, without normalisation, by ProductoNoModificado.
        ''' </summary>
        Dim CodigosModificadores As String
        Dim Tiempo As Integer
        ''' <summary>
        ''' Seat number within the table. DivideProducto assigns one per share and SeparaCuentas
        ''' moves rows by it.
        ''' </summary>
        Dim Persona As Integer
        ''' <summary>
        ''' State code of the row: inserts write 0, ImprimeComanda turns 0 into 6, and the list
        ''' query reads only 0, 1 and 6.
        ''' </summary>
        Dim QueHizo As Integer
        Dim MinMod As Integer
        Dim MaxMod As Integer
        ''' <summary>
        ''' True on both the principal row of a package and its component rows. Components point to
        ''' the principal through IdComandaPaquete, which is 0 on the principal and on ordinary
        ''' rows.
        ''' </summary>
        Dim EsPaquete As Boolean
        Dim IdComandaPaquete As Integer
    End Structure

    ''' <summary>
    ''' Estructura generica para representar un listado de productos (Comandas)
    ''' </summary>
    Private _ListaDeComandas As List(Of Comandas)

    ''' <summary>
    ''' Cada objeto de la clase lista una sola Comanda
    ''' </summary>
    Public EstaComanda As SComanda

    ''' <summary>
    ''' Variable que mantiene los datos de la respuesta al usuario cuando
    ''' se pide mostrar las Comandas que estan en una Mesa
    ''' </summary>
    Public Structure RespuestaComandas
        ''' <summary>
        ''' Set only by MeteProducto, to the identity of the inserted row; it stays 0 on failure and
        ''' in the other methods.
        ''' </summary>
        Dim IdComanda As Integer
        ''' <summary>
        ''' Empty means success, and callers test its length. Several steps append to it, so one
        ''' response can carry more than one message.
        ''' </summary>
        Dim MensajeError As String
        ''' <summary>
        ''' Non-zero when the caller should switch to another table. It holds either the redirect
        ''' returned by ChecaSiHayQueCancelarCheque or, after CambiaProductoDeMesa, the destination
        ''' table.
        ''' </summary>
        Dim NuevoIdMesa As Integer
    End Structure

    ''' <summary>
    ''' Folder where the built-in report layouts are saved on first use and then loaded from disk by
    ''' ImprimeComanda. ImprimeComanda creates the folder when it is missing.
    ''' </summary>
    Dim DirectorioReportes As String = "C:\ReportesCyravan"

    ''' <summary>
    ''' Resets every field to zero, an empty string or False, so a new line starts with no null
    ''' strings.
    ''' </summary>
    Sub New()
        EstaComanda = New SComanda
        EstaComanda.IdMesa = 0
        EstaComanda.IdComanda = 0
        EstaComanda.NumComanda = 0
        EstaComanda.IdProducto = 0
        EstaComanda.NomProducto = ""
        EstaComanda.Cantidad = 0
        EstaComanda.Precio = 0
        EstaComanda.Monto = 0
        EstaComanda.Descuento = 0
        EstaComanda.Modificadores = ""
        EstaComanda.CodigosModificadores = ""
        EstaComanda.Tiempo = 0
        EstaComanda.Persona = 0
        EstaComanda.QueHizo = 0
        EstaComanda.MinMod = 0
        EstaComanda.MaxMod = 0
        EstaComanda.EsPaquete = False
        EstaComanda.IdComandaPaquete = 0
    End Sub

    ''' <summary>
    ''' Copies the arguments into EstaComanda one by one. Precio comes before Cantidad in the
    ''' parameter list, while the structure declares Cantidad first, so positional callers must
    ''' follow the parameter order.
    ''' </summary>
    Sub New(ByVal IdMesa As Integer, ByVal IdComanda As Integer, ByVal NumComanda As Integer, _
            ByVal IdProducto As Integer, ByVal NomProducto As String, ByVal Precio As Double, _
            ByVal Cantidad As Double, ByVal Monto As Double, ByVal Descuento As Double, _
            ByVal Modificadores As String, ByVal CodigosModificadores As String, _
            ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal QueHizo As Integer, _
            ByVal MinMod As Integer, ByVal MaxMod As Integer, ByVal EsPaquete As Boolean, _
            ByVal IdComandaPaquete As Integer)
        EstaComanda = New SComanda
        EstaComanda.IdMesa = IdMesa
        EstaComanda.IdComanda = IdComanda
        EstaComanda.NumComanda = NumComanda
        EstaComanda.IdProducto = IdProducto
        EstaComanda.NomProducto = NomProducto
        EstaComanda.Cantidad = Cantidad
        EstaComanda.Precio = Precio
        EstaComanda.Monto = Monto
        EstaComanda.Descuento = Descuento
        EstaComanda.Modificadores = Modificadores
        EstaComanda.CodigosModificadores = CodigosModificadores
        EstaComanda.Tiempo = Tiempo
        EstaComanda.Persona = Persona
        EstaComanda.QueHizo = QueHizo
        EstaComanda.MinMod = MinMod
        EstaComanda.MaxMod = MaxMod
        EstaComanda.EsPaquete = EsPaquete
        EstaComanda.IdComandaPaquete = IdComandaPaquete
    End Sub

    ''' <summary>
    ''' Propiedad que retorna una Lista de Comandas
    ''' </summary>
    Default Public ReadOnly Property ListaDeComandas(ByVal IdMesa As Integer)
        Get
            ' Queries the database again on every access, so each read of the property returns a
            ' fresh list built by LeeLasComandas for the given table.
            LeeLasComandas(IdMesa)
            Return _ListaDeComandas
        End Get
    End Property

    ''' <summary>
    ''' Lee las Comandas de una Mesa
    ''' </summary>
    Private Sub LeeLasComandas(ByVal IdMesa As Integer)
        ' Uses the shared connection and command. The list is created before the Try, so a failed
        ' query returns an empty or partly filled list rather than Nothing.
        cmd.Connection = conn

        ' Only rows whose QueHizo is 0, 1 or 6 are listed, joined to Productos for the product
        ' name. SQL turns NULL EsPaquete and IdComandaPaquete into 0, and the loop below defaults
        ' the other nullable columns.
        cmd.CommandText = "SELECT IdMesa, IdComanda, NumComanda, C.IdProducto, NomProducto, C.Precio, Cantidad, " & _
                            "Monto, Descuento, Modificadores, CodigosModificadores, Tiempo, Persona, QueHizo, MinMod, MaxMod, " & _
                            "CASE WHEN C.EsPaquete IS NULL THEN 0 ELSE C.EsPaquete END as EsPaquete, " & _
                            "CASE WHEN C.IdComandaPaquete IS NULL THEN 0 ELSE C.IdComandaPaquete END as IdComandaPaquete " & _
                            "FROM Comandas C INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                            "WHERE IdMesa = " & IdMesa & " AND QueHizo IN (0,1,6)"

        _ListaDeComandas = New List(Of Comandas)
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    ' Each element is a full Comandas instance, so its field initializers
                    ' (connection, command, typed dataset, table adapters and helper objects) run
                    ' once per row read.
                    Dim UnaComanda As New Comandas
                    With UnaComanda.EstaComanda
                        .IdMesa = r("IdMesa")
                        .IdComanda = r("IdComanda")
                        .NumComanda = r("NumComanda")
                        .IdProducto = r("IdProducto")
                        .NomProducto = r("NomProducto")
                        .Precio = r("Precio")
                        .Cantidad = r("Cantidad")
                        .Monto = r("Monto")
                        ' Descuento, Modificadores, CodigosModificadores, MinMod and MaxMod may be
                        ' NULL in the table. Each one is first set to its default and overwritten
                        ' only when the column holds a value, because assigning DBNull to these
                        ' fields would throw.
                        .Descuento = 0
                        If Not IsDBNull(r("Descuento")) Then
                            .Descuento = r("Descuento")
                        End If
                        .Modificadores = ""
                        If Not IsDBNull(r("Modificadores")) Then
                            .Modificadores = r("Modificadores")
                        End If
                        .CodigosModificadores = ""
                        If Not IsDBNull(r("CodigosModificadores")) Then
                            .CodigosModificadores = r("CodigosModificadores")
                        End If
                        .Tiempo = r("Tiempo")
                        .Persona = r("Persona")
                        .QueHizo = r("QueHizo")
                        .MinMod = 0
                        If Not IsDBNull(r("MinMod")) Then
                            .MinMod = r("MinMod")
                        End If
                        .MaxMod = 0
                        If Not IsDBNull(r("MaxMod")) Then
                            .MaxMod = r("MaxMod")
                        End If
                        .EsPaquete = r("EsPaquete")
                        .IdComandaPaquete = r("IdComandaPaquete")
                    End With
                    _ListaDeComandas.Add(UnaComanda)
                End While
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown, and the caller gets whatever rows were read before
            ' the failure.
            LogErrores.EscribeError("Error LeeLasComandas" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Mete una Comanda a la Mesa y regresa el IdComanda para saber si todo fue leido exitosamente
    ''' </summary>
    Public Function MeteProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdProducto As String, _
                                 ByVal Cantidad As Double, ByVal Precio As Double, ByVal Monto As Double, ByVal IdEmpleado As Integer, _
                                 ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal Modificadores As String, _
                                 ByVal CodigosModificadores As String, ByVal NuevaComanda As Boolean) As RespuestaComandas

        'PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim EstaRespuesta As New RespuestaComandas
        ' The steps run in this order: status check, closed-or-redirect check, ticket number,
        ' price fallback, insert, negative-quantity log, then promotion recalculation and totals
        ' in the Finally. The response carries the new IdComanda, the error text (empty on
        ' success) and the redirected table, if any.
        EstaRespuesta.IdComanda = 0
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.NuevoIdMesa = 0


        Dim miMesa As New BLL.Mesas
        ' An empty string means the table still has the status and cheque number the caller saw.
        ' Any other text goes back to the caller as the error, and nothing is written.
        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)

        ' The insert runs only when the table is unchanged; otherwise the caller gets the status
        ' message and IdComanda 0.
        If EstaRespuesta.MensajeError.Length = 0 Then
            'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
            Dim IdMesaChecada As Integer = 0
            ' A result of -1 means the table cannot take more products; any other result is an
            ' IdMesa. When that IdMesa differs from the one passed, the product goes to the
            ' returned table and the caller learns of it through NuevoIdMesa.
            IdMesaChecada = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
            If IdMesaChecada = -1 Then
                'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
                EstaRespuesta.MensajeError = "No se puede agregar producto porque la Mesa está cerrada y tiene algún pago !!!"
                Return EstaRespuesta
            Else
                If IdMesa <> IdMesaChecada Then
                    EstaRespuesta.NuevoIdMesa = IdMesaChecada
                    IdMesa = EstaRespuesta.NuevoIdMesa
                End If
            End If
            EstaRespuesta.MensajeError = ""

            ' Lines still at QueHizo 0 on this table share their ticket number. The first line
            ' added after a print gets a new number from the counter.
            Dim NumComanda As Integer = TraeNumeroDeComanda(IdMesa, NuevaComanda)

            Dim IdCaja As Integer = 0
            m.TraeCaja("", 0, IdCaja)

            ' When no unit price is given, it is derived from the total. For example, Monto 100
            ' and Cantidad 3 give Precio 33.33; with Cantidad 0, Precio is simply Monto.
            If Precio = 0 Then
                Precio = Monto
                If Cantidad <> 0 Then
                    Precio = Math.Round(Monto / Cantidad, 2)
                End If
            End If

            cmd.Connection = conn
            ' INSERT ... SELECT from Productos takes the product's Iva rate and stores IVA =
            ' ROUND(Monto - Monto / (1 + Iva), 2), so Monto 116 with Iva 0.16 stores 16.00. If no
            ' product matches @IdProducto, nothing is inserted and SCOPE_IDENTITY() returns NULL.
            ' The Integer assignment then fails and the Catch leaves IdComanda 0 with an error
            ' message.
            cmd.CommandText = "INSERT INTO Comandas(IdMesa, NumComanda, IdProducto, Cantidad, " & _
                                                    "Precio, Descuento, Monto, IVA, " & _
                                                    "IdEmpleado, QueHizo, AQueHora, Modificadores, " & _
                                                    "Tiempo, CodigosModificadores, Persona, IEPS, " & _
                                                    "EsPaquete, IdComandaPaquete) SELECT " & IdMesa & "," & NumComanda & ", IdProducto, " & Cantidad & ", " & _
                                                    Precio & ", 0, " & Monto & ", " & _
                                                    "ROUND(" & Monto & " - (" & Monto & "/(1 + Iva)),2) , " & _
                                                    IdEmpleado & ", 0, GETDATE(), @Modificadores," & Tiempo & ",@CodigosModificadores, " & _
                                                    Persona & ", 0, 0, 0 " & _
                                                    "FROM Productos WHERE IdProducto = @IdProducto ;" & _
                                                    "SELECT SCOPE_IDENTITY() ; "
            ' The shared command can still hold parameters from an earlier call, so they are
            ' cleared before the three used here are added. Nothing strings become empty strings.
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@Modificadores", If(Modificadores, ""))
            cmd.Parameters.AddWithValue("@CodigosModificadores", If(CodigosModificadores, ""))
            cmd.Parameters.AddWithValue("@IdProducto", If(IdProducto, ""))

            Try
                conn.Open()
                EstaRespuesta.IdComanda = cmd.ExecuteScalar
                ' The negative-quantity log runs after the insert because the log row is copied
                ' from the new Comandas row by IdComanda. IdMotivo -1 selects the
                ' negative-quantity form, written with QueHizo 11.
                If Cantidad < 0 Then
                    'SI ES NEGATIVA, SE AGREGA EN LA TABLA DE CANCELACION DE COMANDAS
                    RegistraEnCancelacionComandas(IdEmpleado, -1, EstaRespuesta.IdComanda, 11, 0, 0, 0, Cantidad)
                End If
            Catch ex As Exception
                LogErrores.EscribeError("Error MeteProducto" & vbCrLf & ex.Message, "O")
                EstaRespuesta.IdComanda = 0
                EstaRespuesta.MensajeError = "Error al agregar producto !!!" & vbCrLf & ex.Message
            Finally
                ' This runs even when the insert failed. The promotion step must come before
                ' SumaMesa so that the totals include any free rows it adds or removes. Both use
                ' their own connections, so it does not matter that the shared one is still open
                ' here.
                EstaRespuesta.MensajeError &= AgregaOQuitaGratis(IdProducto, Precio, IdMesa, EstaRespuesta.IdComanda)
                SumaMesa(IdMesa)
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End Try
        End If

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Al modificar un producto en la Mesa
    ''' </summary>
    Public Function ModificaProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, _
                                ByVal Cantidad As Double, ByVal Monto As Double, ByVal Descuento As Double, ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal Modificadores As String, _
                                ByVal CodigosModificadores As String, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, _
                                ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, _
                                ByVal QueHizo As Integer, ByVal IdMotivo As Integer) As RespuestaComandas

        'PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim EstaRespuesta As New RespuestaComandas
        ' Uses the same guard chain as MeteProducto, plus the ProductoNoModificado check against
        ' the values the caller originally read. QueHizo serves both as the state the caller saw
        ' and as the state written back.
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.IdComanda = 0

        Dim miMesa As New BLL.Mesas
        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)

        If EstaRespuesta.MensajeError.Length = 0 Then
            ' Stops when another user changed the row after this caller read it, so two edits of
            ' the same line cannot both apply.
            EstaRespuesta.MensajeError = ProductoNoModificado(IdComanda, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
            If EstaRespuesta.MensajeError.Length > 0 Then
                Return EstaRespuesta
            End If

            'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
            EstaRespuesta.NuevoIdMesa = 0
            Dim IdMesaChecada As Integer = 0
            IdMesaChecada = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
            If IdMesaChecada = -1 Then
                'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
                EstaRespuesta.MensajeError = "No se puede modificar producto porque la Mesa está cerrada y tiene algún pago !!!"
                Return EstaRespuesta
            Else
                If IdMesa <> IdMesaChecada Then
                    ' Unlike MeteProducto, this method does not replace IdMesa. The update is
                    ' keyed by IdComanda, and the table to re-total is read back from the row
                    ' itself.
                    EstaRespuesta.NuevoIdMesa = IdMesaChecada
                End If
            End If

            Dim IdCaja As Integer = 0
            m.TraeCaja(IdMesa, 0, IdCaja)

            cmd.Connection = conn

            Dim DescuentoActual As Double = 0
            ' A discount change is logged only when the new Descuento is non-zero and differs from
            ' the stored one; a change to 0 skips this block entirely. The stored value must be
            ' read here, before the UPDATE below overwrites it.
            If Descuento <> 0 Then
                cmd.CommandText = "SELECT Descuento FROM Comandas WHERE IdComanda = " & IdComanda
                Try
                    conn.Open()
                    DescuentoActual = cmd.ExecuteScalar
                Catch ex As Exception
                    DescuentoActual = 0
                    LogErrores.EscribeError("Error ModificaProducto Leedescuento" & vbCrLf & ex.Message, "O")
                Finally
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                End Try
                If Descuento <> DescuentoActual Then
                    ' 10 is the QueHizo written to the log record for a discount change, with
                    ' IdMotivo naming the reason. The record is written before the UPDATE, so it
                    ' holds the row's previous quantity and amount.
                    RegistraEnCancelacionComandas(IdEmpleado, IdMotivo, IdComanda, 10, Descuento, 0, 0, 0)
                End If
            End If

            ' Logged only when the quantity is negative and has changed, so saving again a row
            ' that was already negative does not log it twice.
            If Cantidad < 0 And Cantidad <> CantidadOriginal Then
                'SI ES NEGATIVA, SE AGREGA EN LA TABLA DE CANCELACION DE COMANDAS SI NO ES LA MISMA QUE YA ESTA ALLI
                RegistraEnCancelacionComandas(IdEmpleado, -1, IdComanda, 11, 0, 0, 0, Cantidad)
            End If

            ' ANOTAR EN LAS COMANDAS DE LOS PAQUETES LA MISMA INFORMACION
            cmd.CommandText = "UPDATE Comandas SET Cantidad = " & Cantidad & ", " & _
                                "Monto = " & Monto & ", Descuento = " & Descuento & ", " & _
                                "IVA = CASE WHEN Monto = 0 THEN 0 ELSE " & Monto & " - " & _
                                        "ROUND(" & Monto & "/(1 + ROUND( IVA/(Monto - IVA), 2 ) ) , 2) END, " & _
                                "IdEmpleado = " & IdEmpleado & ", AQueHora = GETDATE(), " & _
                                "QueHizo = " & QueHizo & ", Modificadores = @Modificadores, " & _
                                "Tiempo = " & Tiempo & ", Persona = " & Persona & ", " & _
                                "CodigosModificadores = @CodigosModificadores  " & _
                                "WHERE IdComanda = " & IdComanda & "; " & _
                                "IF ((SELECT EsPaquete FROM Comandas WHERE IdComanda = " & IdComanda & ") = 1) " & _
                                "UPDATE Comandas SET IdEmpleado = " & IdEmpleado & ", " & _
                                "AQueHora = GETDATE(), " & _
                                "QueHizo = 0, Tiempo = " & Tiempo & ", Persona = " & Persona & "  " & _
                                "WHERE IdComandaPaquete IN (SELECT IdComanda FROM Comandas WHERE IdComanda = " & IdComanda & "); " & _
                                "SELECT IdMesa FROM Comandas WHERE IdComanda = " & IdComanda
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@Modificadores", If(Modificadores, ""))
            cmd.Parameters.AddWithValue("@CodigosModificadores", If(CodigosModificadores, ""))

            Try
                conn.Open()
                ' If the row no longer exists, the batch returns no value and IdMesa becomes 0, so
                ' the Finally skips SumaMesa. The Catch does the same on failure.
                IdMesa = cmd.ExecuteScalar
            Catch ex As Exception
                IdMesa = 0
                EstaRespuesta.IdComanda = 0
                EstaRespuesta.MensajeError = "Error al modificar producto !!!" & vbCrLf & ex.Message
                LogErrores.EscribeError("Error ModificaProducto" & vbCrLf & ex.Message, "O")
            Finally
                If IdMesa <> 0 Then
                    SumaMesa(IdMesa)
                End If
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End Try
        End If

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Cambia el producto a otra mesa
    ''' </summary>
    Public Function CambiaProductoDeMesa(ByVal IdMesaOrigen As Integer, ByVal StatusMesaOrigen As Integer, ByVal NumChequeOrigen As Integer, _
                                         ByVal IdMesaDestino As Integer, ByVal StatusMesaDestino As Integer, ByVal NumChequeDestino As Integer, _
                                         ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, _
                                         ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, _
                                         ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, _
                                         ByVal QueHizo As Integer) As RespuestaComandas
        'PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim EstaRespuesta As New RespuestaComandas
        ' Both tables must still match what the caller saw, the row must be unchanged, the origin
        ' must not be closed (its redirect is remembered) and the destination must not be closed.
        ' Any failed check returns before anything is written.
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.IdComanda = 0
        EstaRespuesta.NuevoIdMesa = 0

        Dim miMesa As New BLL.Mesas

        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesaOrigen, StatusMesaOrigen, NumChequeOrigen)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesaDestino, StatusMesaDestino, NumChequeDestino)
        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        EstaRespuesta.MensajeError = ProductoNoModificado(IdComanda, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        Dim IdMesaChecada As Integer = g.ChecaSiHayQueCancelarCheque(IdMesaOrigen, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede cambiar producto porque la Mesa de origen está cerrada y ya tiene un pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> IdMesaOrigen Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
            End If
        End If

        ' Only -1 blocks the move here; any redirect of the destination is not used.
        If g.ChecaSiHayQueCancelarCheque(IdMesaDestino, 0) = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede cambiar producto porque la Mesa de destino está cerrada y ya tiene un pago !!!"
            Return EstaRespuesta
        End If

        cmd.Connection = conn
        ' ANOTAR EN LAS COMANDAS DE LOS PAQUETES LA MISMA INFORMACION
        cmd.CommandText = "UPDATE Comandas SET IdMesa = " & IdMesaDestino & " " & _
                            "WHERE IdComanda = " & IdComanda & " OR IdComandaPaquete = " & IdComanda

        Try
            conn.Open()
            ' On success NuevoIdMesa becomes the destination, replacing any origin redirect, so
            ' the caller reloads the destination table.
            cmd.ExecuteNonQuery()

            'SI SE CAMBIO EXITOSO EL PRODUCTO, MANDA A LLAMAR A LA PAGINA A RECREAR LA MESA DESTINO
            EstaRespuesta.NuevoIdMesa = IdMesaDestino
        Catch ex As Exception
            EstaRespuesta.MensajeError = "Error al cambiar producto de Mesa !!!" & ex.Message
            LogErrores.EscribeError("Error CambiaProductoDeMesa" & vbCrLf & ex.Message, "O")
        Finally
            ' Both sides are re-totaled even when the move failed; only an IdMesaDestino of 0 is
            ' skipped.
            If IdMesaDestino <> 0 Then
                SumaMesa(IdMesaDestino)
            End If
            SumaMesa(IdMesaChecada)
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Para borrar un producto de la Mesa
    '''   Recibe el IdMotivo para saber bajo cuales circunstancias se borra
    ''' </summary>
    Public Function BorraProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, _
                                  ByVal IdMotivo As Integer, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, _
                                  ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, _
                                  ByVal QueHizo As Integer) As RespuestaComandas
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.IdComanda = 0

        ' An IdComanda of 0 means the line was never saved, so there is nothing to delete or log.
        If IdComanda = 0 Then
            EstaRespuesta.MensajeError = "El producto no se puede borrar porque todavía no existe en la Mesa !!!"
            Return EstaRespuesta
        End If

        '   PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim miMesa As New BLL.Mesas

        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        EstaRespuesta.MensajeError = ProductoNoModificado(IdComanda, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        EstaRespuesta.NuevoIdMesa = 0
        Dim IdMesaChecada As Integer = 0
        IdMesaChecada = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede borrar producto porque la Mesa está cerrada y ya tiene un pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> IdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                ' The redirect replaces IdMesa so that SumaMesa below totals the table the caller
                ' is sent to.
                IdMesa = IdMesaChecada
            End If
        End If

        Dim IdCaja As Integer = 0
        m.TraeCaja("", 0, IdCaja)

        ' The cancellation record (QueHizo 6, with the caller's IdMotivo) is written before the
        ' DELETE because it is copied from the Comandas row itself; after the delete there would
        ' be nothing to copy.
        cmd.Connection = conn

        'LO METE EN LA TABLA DE CANCELACION
        RegistraEnCancelacionComandas(IdEmpleado, IdMotivo, IdComanda, 6, 0, 0, 0, 0)

        ' Removes the row and, when it is a package principal, all of its components.
        cmd.CommandText = "DELETE Comandas WHERE IdComanda = " & IdComanda & " OR IdComandaPaquete = " & IdComanda
        Try
            conn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            LogErrores.EscribeError("Error BorraProducto" & vbCrLf & ex.Message, "O")
            IdMesa = 0
            EstaRespuesta.IdComanda = 0
            EstaRespuesta.MensajeError = "Error al borrar producto !!!" & vbCrLf & ex.Message
        Finally
            ' The Catch zeroes IdMesa, so totals are recomputed only after a successful delete.
            If IdMesa <> 0 Then
                SumaMesa(IdMesa)
            End If
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Suma el total de Comandas y regresa el resultado por ByRef
    ''' </summary>
    Public Sub SumaMesa(ByVal EsteIdMesa As Integer, Optional ByRef TotalDeLaMesa As Double = 0)
        ' Opens its own connection, so it can be called from Finally blocks while the shared
        ' connection is still open.
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = conn
        ' Overwrites the table's Total, Descuento, IVA and IEPS with sums over all of its Comandas
        ' rows, whatever their QueHizo. A table with no rows produces NULL sums, which are written
        ' as 0. IdDescuento is reset to 0 on every call. The trailing SELECT returns the new Total
        ' for the ByRef argument.
        cmd.CommandText = "UPDATE Mesas SET Total = CASE WHEN S.Total IS NULL THEN 0 ELSE S.Total END, " & _
                            "Descuento = CASE WHEN S.Descuento IS NULL THEN 0 ELSE S.Descuento END, " & _
                            "IdDescuento = 0, " & _
                            "IVA = CASE WHEN S.IVA IS NULL THEN 0 ELSE S.IVA END, " & _
                            "IEPS = CASE WHEN S.IEPS IS NULL THEN 0 ELSE S.IEPS END FROM " & vbCrLf & _
                                    "                                    (SELECT SUM(Monto) as Total, SUM(C.Descuento) as Descuento, " & vbCrLf & _
                                            "                                         SUM(IVA) as IVA, SUM(IEPS) as IEPS FROM Comandas C WHERE C.IdMesa = " & EsteIdMesa & ") as S " & _
                                    "WHERE IdMesa = " & EsteIdMesa & "; " & _
                            "SELECT Total FROM Mesas WHERE IdMesa = " & EsteIdMesa
        Try
            conn.Open()
            ' On failure TotalDeLaMesa keeps the caller's value, and the error is only logged.
            TotalDeLaMesa = cmd.ExecuteScalar
        Catch ex As Exception
            LogErrores.EscribeError("Error SumaMesa" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Trae el numero de Comanda actual
    ''' </summary>
    Private Function TraeNumeroDeComanda(ByVal EsteIdMesa As Integer, ByVal NuevaComanda As Boolean) As Integer
        Dim regreso As Integer = 0
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = conn
        ' Finds the highest ticket number among the table's unsent rows (QueHizo 0). Rows already
        ' printed and marked 6 are ignored, so right after a print this returns 0.
        cmd.CommandText = "SELECT CASE WHEN MAX(NumComanda) IS NULL THEN 0 ELSE MAX(NumComanda) END as NumComanda FROM Comandas " & _
                            "WHERE (QueHizo = 0) AND (IdMesa = " & EsteIdMesa & ") "
        Try
            conn.Open()
            regreso = cmd.ExecuteScalar
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeNumeroDeComanda" & vbCrLf & ex.Message, "O")
            regreso = 0
        End Try

        ' A 0 from the query, or from an error, takes a new number from the counter row in
        ' Numeros: the UPDATE increments Valor and the SELECT in the same batch returns it. For
        ' example, Valor 41 becomes 42, and 42 is returned.
        If regreso = 0 Then
            'LA MESA SE DESOCUPO, AGREGA 1 AL NUMERO DE COMANDA
            cmd.CommandText = "UPDATE Numeros SET Valor = Valor + 1 WHERE IdNumero = 2; " & _
                              "SELECT Valor FROM Numeros WHERE IdNumero = 2; "
            Try
                ' Runs on the connection opened for the first query, which stays open until the
                ' check below.
                regreso = cmd.ExecuteScalar
            Catch ex As Exception
                LogErrores.EscribeError("Error TraeNumeroDeComanda UPDATE" & vbCrLf & ex.Message, "O")
            End Try
        End If
        If conn.State = ConnectionState.Open Then
            conn.Close()
        End If
        Return regreso
    End Function

    ''' <summary>
    ''' Filled only by ImprimeComanda from Parametros. LeeParametro searches it, so
    ''' ConfigureCrystalReports finds parameter values only after that load.
    ''' </summary>
    Private losParametros As New List(Of Parametros)
    ''' <summary>
    ''' Search key for BuscaParametro. A Predicate takes no extra argument, so LeeParametro sets
    ''' this field right before each Find.
    ''' </summary>
    Private ParametroABuscar As Integer = 0

    Private g As New Generales
    Private conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
    ''' <summary>
    ''' conn, cmd and r are shared by most methods, each of which sets cmd.Connection and
    ''' CommandText before its own query. Parameters are cleared only by the methods that add
    ''' parameters.
    ''' </summary>
    Private cmd As New SqlCommand
    Private r As SqlDataReader = Nothing
    Private m As New Mesas

    ''' <summary>
    ''' Predicate for List.Find. It compares against ParametroABuscar because the delegate has no
    ''' slot for the wanted id.
    ''' </summary>
    Private Function BuscaParametro(ByVal bk As Parametros) As Boolean
        If bk.Parametro.IdParametro = ParametroABuscar Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the Valor of the first loaded parameter with that IdParametro. This class reads
    ''' parameters 1, 2, 3, 48 and 49 through it.
    ''' </summary>
    Private Function LeeParametro(ByVal EsteNumero As Integer) As String
        ParametroABuscar = EsteNumero
        Return losParametros.Find(AddressOf BuscaParametro).Parametro.Valor
    End Function

    ''' <summary>
    ''' Si el producto ya fue editado por alguien más se evita duplicación de 
    '''  producto o cantidades erroneas de Insumos
    ''' </summary>
    Private Function ProductoNoModificado(ByVal IdComanda As Integer, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, _
                                          ByVal TiempoOriginal As Integer, ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, _
                                          ByVal CodigosModificadoresOriginales As String, ByVal QueHizo As Integer) As String
        Dim regreso As String = ""

        ' A line not yet saved (IdComanda 0) cannot have been changed by anyone else, so it
        ' passes.
        If IdComanda = 0 Then
            Return regreso
        End If

        ' Uses its own connection and command, so the text and parameters of the shared command
        ' are left untouched.
        Dim conn1 As New SqlConnection(conn.ConnectionString)
        Dim cmd1 As New SqlClient.SqlCommand
        ' The comparison is made with line breaks turned into '|'. Here CRLF and then LF are
        ' replaced in the caller's text, and the SQL replaces CRLF, CR and LF in the stored value.
        ModificadoresOriginales = ModificadoresOriginales.Replace(vbCrLf, "|").Replace(vbLf, "|")

        cmd1.Connection = conn1
        ' Counts the rows that still match every value the caller saw. A count of 0 means the row
        ' was changed, deleted or moved to another QueHizo, and the operation must be refused.
        cmd1.CommandText = "SELECT COUNT(*) FROM Comandas WHERE Cantidad = " & CantidadOriginal & " " & _
                                "AND Monto = " & MontoOriginal & " " & _
                                "AND Tiempo = " & TiempoOriginal & " AND Persona = " & PersonaOriginal & " " & _
                                "AND REPLACE(REPLACE(REPLACE(Modificadores, CHAR(13) + CHAR(10), '|'), CHAR(13), '|') , CHAR(10), '|') = @ModificadoresOriginales " & _
                                "AND CodigosModificadores = @CodigosModificadoresOriginales " & _
                                "AND IdComanda = " & IdComanda & " AND QueHizo = " & QueHizo
        cmd1.Parameters.AddWithValue("@ModificadoresOriginales", ModificadoresOriginales)
        cmd1.Parameters.AddWithValue("@CodigosModificadoresOriginales", If(CodigosModificadoresOriginales, ""))

        Try
            conn1.Open()
            If cmd1.ExecuteScalar = 0 Then
                regreso = "Producto modificado por alguien más !!!"
                regreso &= vbCrLf & ModificadoresOriginales
            End If
        Catch ex As Exception
            ' A failed query is reported the same way as a changed row, so the caller never
            ' proceeds on a row it could not check.
            regreso = "Producto modificado por alguien más !!!" & vbCrLf & ex.Message
            LogErrores.EscribeError("Error ProductoNoModificado" & vbCrLf & ex.Message, "O")
        Finally
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try
        Return regreso
    End Function

    ''' <summary>
    ''' ImprimeComanda sets this from RevisaServidorCheque on the main report.
    ''' ConfigureCrystalReports then reads it for both the main and the master report.
    ''' </summary>
    Private ImprimeComandaConDataSet As Boolean = False

    ''' <summary>
    ''' Typed dataset and table adapters, used only when ImprimeComandaConDataSet is True.
    ''' ConfigureCrystalReports fills the tables on first need and keeps them for the life of the
    ''' instance.
    ''' </summary>
    Dim icDataSet As New CyravanDataSet
    Dim mesasTA As New CyravanDataSetTableAdapters.MesasTableAdapter
    Dim empleadosTA As New CyravanDataSetTableAdapters.EmpleadosTableAdapter
    Dim comandasTA As New CyravanDataSetTableAdapters.ComandasTableAdapter
    Dim productosTA As New CyravanDataSetTableAdapters.productosTableAdapter
    Dim gruposTA As New CyravanDataSetTableAdapters.GrupoProductosTableAdapter
    Dim vComandas As New CyravanDataSetTableAdapters.vComandasTableAdapter

    ''' <summary>
    ''' Se le manda un NumeroDeCheque para imprmirlo si se le pide al garzon
    ''' </summary>
    Public Function ImprimeComanda(ByVal EsteIdMesa As Integer, Optional ByVal EsteNumeroDeCheque As Integer = 0, Optional ByVal EsAbreCierra As Boolean = False) As RespuestaComandas
        ' Prints the table's unsent lines (QueHizo 0): one main ticket per printer the products
        ' map to, then optional master tickets for food (family A) and drinks (family B). Finally
        ' it marks those lines as sent (6). Any printing error returns early with the lines still
        ' at 0, so the next call prints them again.
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.NuevoIdMesa = 0
        Dim IdMesaChecada As Integer = 0

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        IdMesaChecada = g.ChecaSiHayQueCancelarCheque(EsteIdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede imprimir Comanda porque la Mesa está cerrada y ya tiene algun pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> EsteIdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                ' From here on, every query and report uses the redirected table.
                EsteIdMesa = EstaRespuesta.NuevoIdMesa
            End If
        End If

        Dim misParametros As New Parametros
        ' Loads the parameter list that LeeParametro and ConfigureCrystalReports read. This must
        ' happen before any report is configured.
        losParametros = misParametros.ListaDeParametros

        cmd.Connection = conn
        cmd.CommandType = CommandType.Text

        Try
            ' The shared connection is opened once here and used for every query up to the final
            ' UPDATE.
            conn.Open()
        Catch ex As Exception
            EstaRespuesta.MensajeError &= "Error al imprimir Comanda (abre conexión): " & ex.Message
            LogErrores.EscribeError("Error ImprimeComanda" & vbCrLf & ex.Message, "O")
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            Return EstaRespuesta
        End Try

        Dim myReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim myReportDocumentMaestra As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

        ' On first use, the built-in FormatoComanda layout is written to DirectorioReportes. From
        ' then on the file on disk is loaded, so a layout file placed there is used instead of the
        ' built-in one.
        If Not My.Computer.FileSystem.FileExists(DirectorioReportes & "\Comanda.rpt") Then
            Dim myFormatoComanda As CrystalDecisions.CrystalReports.Engine.ReportDocument = New FormatoComanda
            If Not My.Computer.FileSystem.DirectoryExists(DirectorioReportes) Then
                My.Computer.FileSystem.CreateDirectory(DirectorioReportes)
            End If
            Try
                myFormatoComanda.SaveAs(DirectorioReportes & "\Comanda.rpt", False)
            Catch ex As Exception
                EstaRespuesta.MensajeError &= "Error al guardar formato !!! " & ex.Message
                LogErrores.EscribeError("Error ImprimeComanda carga Comanda.rpt" & vbCrLf & ex.Message, "O")
            End Try
        End If
        myReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
            ' A load failure is recorded in MensajeError, but processing continues with the
            ' document that failed to load.
            myReportDocument.Load(DirectorioReportes & "\Comanda.rpt")
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda load Comanda.rpt" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "Error al cargar formato !!! " & ex.Message
        End Try

        Try
            ' Decides once, from the main report, whether the reports take their data from the
            ' typed dataset. As a side effect, a database-bound report may be rebound to the
            ' configured server and saved again.
            ImprimeComandaConDataSet = Me.RevisaServidorCheque(myReportDocument)
        Catch ex As Exception
            LogErrores.EscribeError("Error al revisar Servidor de " & DirectorioReportes & "\Comanda.rpt" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "Error al revisar Servidor de " & DirectorioReportes & "\Comanda.rpt" & vbCrLf & ex.Message
        End Try

        ' Same save-then-load steps for the master ticket layout, using the built-in
        ' ComandaMaestra report.
        If Not My.Computer.FileSystem.FileExists(DirectorioReportes & "\ComandaMaestra.rpt") Then
            Dim myFormatoComanda As CrystalDecisions.CrystalReports.Engine.ReportDocument = New ComandaMaestra
            If Not My.Computer.FileSystem.DirectoryExists(DirectorioReportes) Then
                My.Computer.FileSystem.CreateDirectory(DirectorioReportes)
            End If
            Try
                myFormatoComanda.SaveAs(DirectorioReportes & "\ComandaMaestra.rpt", False)
            Catch ex As Exception
                LogErrores.EscribeError("Error ImprimeComanda carga ComandaMaestra.rpt" & vbCrLf & ex.Message, "O")
                EstaRespuesta.MensajeError &= "Error al guardar formato Comanda Maestra !!! " & ex.Message
            End Try
        End If
        myReportDocumentMaestra = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
            myReportDocumentMaestra.Load(DirectorioReportes & "\ComandaMaestra.rpt")
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda load ComandaMaestra.rpt" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "Error al cargar formato Comanda Maestra !!! " & ex.Message
        End Try

        ' In both layouts, any formula whose name contains HoraImpresion is replaced with a
        ' Crystal formula that prints "Hora: " followed by the current time.
        For Each FormulaField As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In myReportDocument.DataDefinition.FormulaFields
            If FormulaField.Name.Contains("HoraImpresion") Then
                FormulaField.Text = """Hora: "" & CurrentTime "
            End If
        Next FormulaField
        For Each FormulaField As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In myReportDocumentMaestra.DataDefinition.FormulaFields
            If FormulaField.Name.Contains("HoraImpresion") Then
                FormulaField.Text = """Hora: "" & CurrentTime "
            End If
        Next FormulaField

        ' The Text3 object of the main layout shows the cheque number only when one is passed;
        ' otherwise it is blanked.
        If EsteNumeroDeCheque <> 0 Then
            CType(myReportDocument.ReportDefinition.ReportObjects.Item("Text3"), CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Cheque No. " & EsteNumeroDeCheque
        Else
            CType(myReportDocument.ReportDefinition.ReportObjects.Item("Text3"), CrystalDecisions.CrystalReports.Engine.TextObject).Text = ""
        End If

        Dim miMesa As New BLL.Mesas
        ' Reads the table's name and caja on the shared connection. The reader is closed
        ' explicitly because the same connection runs the next queries.
        cmd.CommandText = "SELECT Mesa, IdCaja FROM Mesas WHERE IdMesa = " & EsteIdMesa
        Dim laMesa As String = ""
        Dim IdCaja As Integer = 0
        Try
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    laMesa = r("Mesa")
                    IdCaja = r("IdCaja")
                End While
            End If
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda SELECT Mesa" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "No se pudo obtener la mesa: " & EsteIdMesa & vbCrLf & ex.Message
        End Try

        Dim IdEmpleado As Integer = 1
        ' The employee reported as sender is the one on the first unsent row found. The default of
        ' 1 remains only if this query throws.
        cmd.CommandText = "SELECT TOP 1 IdEmpleado FROM Comandas WHERE IdMesa = " & EsteIdMesa & " AND Quehizo = 0"
        Try
            IdEmpleado = cmd.ExecuteScalar
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda SELECT IdEmpleado" & vbCrLf & ex.Message, "O")
        End Try

        ' A station is looked up by table name only when the table belongs to the authorized caja.
        ' Otherwise IdEstacion stays 0, and the printer query below uses caja printers.
        Dim IdCajaAutorizada As Integer = g.EstaAutorizadaLaCaja.IdCaja
        Dim IdEstacion As Integer = 0
        If IdCajaAutorizada = IdCaja Then 'AQUI DEBO CHECAR POR IDMESA NO POR IDCAJA
            Dim mesaEstacion As New Mesas
            IdEstacion = mesaEstacion.TraeEstacionDeUnaMesa(laMesa, "")
        End If

        Dim CualImpresora As String = ""
        ' Caja routing, used for a table of another caja or when EsAbreCierra is set: printers
        ' come only from ImpresorasPorCaja, and the caja name fills both name columns. A printer
        ' assigned to the product (IxGP1) takes precedence over one assigned to its group (IxGP).
        ' DISTINCT returns one row per printer combination, so each printer gets one ticket
        ' however many lines it covers.
        If IdCaja <> IdCajaAutorizada Or EsAbreCierra Then
            cmd.CommandText = "SELECT DISTINCT CASE WHEN IxC1.NombreEnCaja IS NULL THEN IxC.NombreEnCaja ELSE IxC1.NombreEnCaja END as NombreEnEstacion, " & _
                                            "CASE WHEN IxC1.NombreEnCaja IS NULL THEN IxC.NombreEnCaja ELSE IxC1.NombreEnCaja END as NombreEnCaja, " & _
                                            "CASE WHEN IxC1.NombreEnCaja IS NULL THEN IxC.Copias ELSE IxC1.Copias END as Copias " & _
                                     "FROM Comandas C  " & _
                                     "INNER JOIN Productos P ON C.IdProducto = P.IdProducto  " & _
                                     "INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo  " & _
                                     "LEFT JOIN ImpresorasPorGrupoProducto IxGP ON G.IdGrupo = IxGP.IdGrupo  " & _
                                     "LEFT JOIN ImpresorasPorCaja IxC ON IxGP.IdImpresora = IxC.IdImpresora AND IxC.IdCaja = " & IdCaja.ToString & " " & _
                                     "LEFT JOIN ImpresorasPorGrupoProducto IxGP1 ON P.IdProducto = IxGP1.IdProducto  " & _
                                     "LEFT JOIN ImpresorasPorCaja IxC1 ON IxGP1.IdImpresora = IxC1.IdImpresora AND IxC1.IdCaja = " & IdCaja.ToString & " " & _
                                     "WHERE C.IdMesa = " & EsteIdMesa & " AND C.QueHizo = 0 "
        Else
            ' Station routing: the station printer name comes from ImpresorasPorEstacion (product
            ' before group) and the caja name from ImpresorasPorCaja. Copias falls through
            ' station-product, station-group, caja-product and caja-group, then defaults to 1. For
            ' example, with no station mapping and a caja group mapping set to 2 copies, Copias is
            ' 2.
            cmd.CommandText = "SELECT DISTINCT CASE WHEN IxE1.NombreEnEstacion IS NULL THEN IxE.NombreEnEstacion ELSE IxE1.NombreEnEstacion END as NombreEnEstacion, " & vbCrLf & _
                                "                                CASE WHEN IxC1.NombreEnCaja IS NULL THEN IxC.NombreEnCaja ELSE IxC1.NombreEnCaja END as NombreEnCaja," & vbCrLf & _
                                "                                CASE WHEN IxE1.Copias IS NOT NULL THEN IxE1.Copias ELSE" & vbCrLf & _
                                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "CASE WHEN IxE.Copias IS NOT NULL THEN IxE.Copias ELSE" & vbCrLf & _
                                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "CASE WHEN IxC1.Copias IS NOT NULL THEN IxC1.Copias ELSE" & vbCrLf & _
                                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "CASE WHEN IxC.Copias IS NOT NULL THEN IxC.Copias ELSE" & vbCrLf & _
                                                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "1 " & vbCrLf & _
                                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbCrLf & _
                                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbCrLf & _
                                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbCrLf & _
                                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END as Copias" & vbCrLf & _
                                "                                FROM Comandas C  " & vbCrLf & _
                                "                                INNER JOIN Productos P ON C.IdProducto = P.IdProducto  " & vbCrLf & _
                                "                                INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo  " & vbCrLf & _
                                "                                LEFT JOIN ImpresorasPorGrupoProducto IxGP ON G.IdGrupo = IxGP.IdGrupo  " & vbCrLf & _
                                "                                LEFT JOIN ImpresorasPorEstacion IxE ON IxGP.IdImpresora = IxE.IdImpresora AND IxE.IdEstacion = " & IdEstacion & " " & _
                                "LEFT JOIN ImpresorasPorGrupoProducto IxGP1 ON P.IdProducto = IxGP1.IdProducto  " & vbCrLf & _
                                "                                LEFT JOIN ImpresorasPorEstacion IxE1 ON IxGP1.IdImpresora = IxE1.IdImpresora AND IxE1.IdEstacion = " & IdEstacion & " " & _
                                "LEFT JOIN ImpresorasPorCaja IxC ON IxGP.IdImpresora = IxC.IdImpresora AND IxC.IdCaja = " & IdCaja & " " & _
                                "LEFT JOIN ImpresorasPorCaja IxC1 ON IxGP1.IdImpresora = IxC1.IdImpresora AND IxC1.IdCaja = " & IdCaja & " " & _
                                "WHERE C.IdMesa = " & EsteIdMesa & " And C.QueHizo = 0"
        End If
        Dim r2 As SqlClient.SqlDataReader
        Try
            r2 = cmd.ExecuteReader
            If r2.HasRows Then
                While r2.Read
                    ' Rows without a NombreEnEstacion (which is the caja name in the caja branch)
                    ' are skipped. The first name is the printer the ticket goes to, and the
                    ' second is passed to the report as EstaImpresora.
                    If Not IsDBNull(r2("NombreEnEstacion")) Then
                        Dim Copias As Integer = 1
                        If Not IsDBNull(r2("Copias")) Then
                            Copias = r2("Copias")
                        End If
                        CualImpresora = ""
                        ' The family is empty and IdComanda is 0 for the main ticket.
                        ' CualImpresora comes back non-empty only when printing fails.
                        ConfigureCrystalReports(myReportDocument, EsteIdMesa, IdCaja, 0, _
                                                "", r2("NombreEnEstacion").ToString, r2("NombreEnCaja").ToString, _
                                                CualImpresora, IdEmpleado, Copias)
                        ' A print error stops the whole job before the UPDATE that marks lines as
                        ' sent, so the lines stay at QueHizo 0.
                        If CualImpresora.Length > 0 Then
                            EstaRespuesta.MensajeError &= CualImpresora
                            If conn.State = ConnectionState.Open Then
                                conn.Close()
                            End If
                            myReportDocument.Close()
                            myReportDocumentMaestra.Close()
                            Return EstaRespuesta
                        End If
                    End If
                End While
            End If
            r2.Close()
            myReportDocument.Close()
            ' The main document is released here; the master document stays open for the sections
            ' below.
            myReportDocument.Dispose()
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda Imprime en IdEstacion " & IdEstacion & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "Error al imprimir Comanda: " & ex.Message
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            myReportDocument.Close()
            myReportDocumentMaestra.Close()
            Return EstaRespuesta
        End Try

        '****************************************************************
        '****************************************************************
        '****************************************************************
        ' INSERCION DE COMANDAS MAESTRAS PARA LA IMPRESION DE LAS MISMAS
        '
        Dim conn2 As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        ' The COUNT queries run on this second connection, while printer lists are read through
        ' the shared command and connection.
        conn2.Open()
        Dim cmd2 As New SqlCommand
        cmd2.Connection = conn2

        '****************************************************************
        ' SE HACE LA DE COMANDAS DE ALIMENTOS
        If LeeParametro(48) <> "0" Then
            ' Parameter 48 is both the switch and the repeat count. A value of "0" skips the food
            ' master ticket, and a value of n prints the layout n times per printer, each time
            ' with that printer's Copias. For example, 2 with Copias 3 gives six prints.
            CType(myReportDocumentMaestra.ReportDefinition.ReportObjects.Item("Text3"), CrystalDecisions.CrystalReports.Engine.TextObject).Text = "* COMANDA MAESTRA *" & vbCrLf & "ALIMENTOS"
            ' Only unsent lines whose group is family A and flagged IncluirEnComandaMaestra are
            ' counted; when there are none, no food master ticket prints.
            cmd2.CommandText = "SELECT COUNT(IdComanda) FROM Comandas C " & _
                                "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                "INNER JOIN GrupoProductos G ON G.IdGrupo = P.IdGrupo " & _
                                "WHERE IdMesa = " & EsteIdMesa & " AND QueHizo = 0 " & _
                                "AND Familia = 'A' AND IncluirEnComandaMaestra = 1 "
            Try
                If cmd2.ExecuteScalar <> 0 Then
                    ' Same caja-versus-station choice as for the main ticket. A printer qualifies
                    ' when its ImprimeComandaMaestra text contains 'A'.
                    If IdCaja <> IdCajaAutorizada Or EsAbreCierra Then
                        cmd.CommandText = "SELECT NombreEnCaja as NombreEnEstacion, Copias FROM Impresoras " & _
                                        " INNER JOIN ImpresorasPorCaja AS IxE ON Impresoras.IdImpresora = IxE.IdImpresora AND IxE.IdCaja = " & IdCaja.ToString & _
                                        " WHERE CHARINDEX('A',ImprimeComandaMaestra) > 0 "
                    Else
                        cmd.CommandText = "SELECT NombreEnEstacion, Copias FROM Impresoras " & _
                                        " INNER JOIN ImpresorasPorEstacion AS IxE ON Impresoras.IdImpresora = IxE.IdImpresora AND IxE.IdEstacion = " & IdEstacion.ToString & _
                                        " WHERE CHARINDEX('A',ImprimeComandaMaestra) > 0 "
                    End If
                    r2 = cmd.ExecuteReader
                    If r2.HasRows Then
                        While r2.Read
                            For v As Integer = 1 To LeeParametro(48)
                                CualImpresora = ""
                                Dim Copias As Integer = 1
                                If Not IsDBNull(r2("Copias")) Then
                                    Copias = r2("Copias")
                                End If
                                ' The printer name is passed both as the print target and as
                                ' EstaImpresora, and 'A' is passed as EstaFamilia.
                                ConfigureCrystalReports(myReportDocumentMaestra, EsteIdMesa, IdCaja, 0, _
                                                        "A", r2("NombreEnEstacion").ToString, r2("NombreEnEstacion").ToString, CualImpresora, IdEmpleado, _
                                                        Copias)
                                If CualImpresora.Length > 0 Then
                                    EstaRespuesta.MensajeError = CualImpresora
                                    If conn.State = ConnectionState.Open Then
                                        conn.Close()
                                    End If
                                    conn2.Close()
                                    myReportDocumentMaestra.Close()
                                    Return EstaRespuesta
                                End If
                            Next
                        End While
                    End If
                    r2.Close()
                End If
            Catch ex As Exception
                LogErrores.EscribeError("Error ImprimeComanda Imprime CM A" & vbCrLf & ex.Message, "O")
                EstaRespuesta.MensajeError &= "Error al imprimir Comanda Maestra Alimentos: " & ex.Message
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn2.Close()
                myReportDocumentMaestra.Close()
                Return EstaRespuesta
            End Try
        End If
        '
        ' SE HACE LA DE COMANDAS DE BEBIDAS
        '
        If LeeParametro(49) <> "0" Then
            ' The drinks section mirrors the food one, using parameter 49, family 'B' and printers
            ' whose ImprimeComandaMaestra contains 'B'.
            CType(myReportDocumentMaestra.ReportDefinition.ReportObjects.Item("Text3"), CrystalDecisions.CrystalReports.Engine.TextObject).Text = "* COMANDA MAESTRA *" & vbCrLf & "BEBIDAS"
            cmd2.CommandText = "SELECT COUNT(IdComanda) FROM Comandas C " & _
                                "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                "INNER JOIN GrupoProductos G ON G.IdGrupo = P.IdGrupo " & _
                                "WHERE IdMesa = " & EsteIdMesa & " AND QueHizo = 0 " & _
                                "AND Familia = 'B' AND IncluirEnComandaMaestra = 1 "
            Try
                If cmd2.ExecuteScalar > 0 Then
                    If IdCaja <> IdCajaAutorizada Or EsAbreCierra Then
                        cmd.CommandText = "SELECT NombreEnCaja as NombreEnEstacion, Copias FROM Impresoras " & _
                                        " INNER JOIN ImpresorasPorCaja AS IxE ON Impresoras.IdImpresora = IxE.IdImpresora AND IxE.IdCaja = " & IdCaja.ToString & _
                                        " WHERE CHARINDEX('B',ImprimeComandaMaestra) > 0 "
                    Else
                        cmd.CommandText = "SELECT NombreEnEstacion, Copias FROM Impresoras " & _
                                        " INNER JOIN ImpresorasPorEstacion AS IxE ON Impresoras.IdImpresora = IxE.IdImpresora AND IxE.IdEstacion = " & IdEstacion.ToString & _
                                        " WHERE CHARINDEX('B',ImprimeComandaMaestra) > 0 "
                    End If
                    r2 = cmd.ExecuteReader
                    If r2.HasRows Then
                        While r2.Read
                            For v As Integer = 1 To LeeParametro(49)
                                CualImpresora = ""
                                Dim Copias As Integer = 1
                                If Not IsDBNull(r2("Copias")) Then
                                    Copias = r2("Copias")
                                End If
                                ConfigureCrystalReports(myReportDocumentMaestra, EsteIdMesa, IdCaja, 0, _
                                                        "B", r2("NombreEnEstacion").ToString, r2("NombreEnEstacion").ToString, CualImpresora, IdEmpleado, _
                                                        Copias)
                                If CualImpresora.Length > 0 Then
                                    EstaRespuesta.MensajeError &= CualImpresora
                                    If conn.State = ConnectionState.Open Then
                                        conn.Close()
                                    End If
                                    conn2.Close()
                                    myReportDocumentMaestra.Close()
                                    Return EstaRespuesta
                                End If
                            Next
                        End While
                    End If
                    r2.Close()
                End If
            Catch ex As Exception
                LogErrores.EscribeError("Error ImprimeComanda imprime CM B" & vbCrLf & ex.Message, "O")
                EstaRespuesta.MensajeError &= "Error al imprimir Comanda Maestra Bebidas: " & ex.Message
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn2.Close()
                myReportDocumentMaestra.Close()
                Return EstaRespuesta
            End Try
        End If

        myReportDocumentMaestra.Close()
        myReportDocumentMaestra.Dispose()

        If conn2.State = ConnectionState.Open Then
            conn2.Close()
        End If

        '****************************************************************
        '****************************************************************
        '****************************************************************
        'A TODO LO QUE NO SE ENVIO LO DEJA COMO ENVIADO
        cmd.CommandText = "UPDATE Comandas SET QueHizo = 6, AQueHora = GETDATE(), Enviada = GETDATE() " & _
                            "WHERE IdMesa = " & EsteIdMesa & " AND QueHizo = 0 "

        ' Reached only when every print succeeded. All unsent lines of the table become 6 and get
        ' a send time, which excludes them from the next print and from TraeNumeroDeComanda.
        Try
            cmd.ExecuteNonQuery()
            conn.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error ImprimeComanda UPDATE Comandas " & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError &= "Error al actualizar Impresión de Comanda: " & ex.Message
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            Return EstaRespuesta
        End Try

        'Libera los objetos
        If myReportDocument IsNot Nothing Then
            myReportDocument.Close()
            myReportDocument.Dispose()
        End If
        If myReportDocumentMaestra IsNot Nothing Then
            myReportDocumentMaestra.Close()
            myReportDocumentMaestra.Dispose()
        End If

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Configura el reporte con sus parametros y lo imprime en la impresora indicada
    ''' </summary>
    Public Sub ConfigureCrystalReports(ByRef EsteReporte As CrystalDecisions.CrystalReports.Engine.ReportDocument, _
                                ByVal EsteIdMesa As Integer, ByVal NoCaja As Integer, _
                                ByVal EsteIdComanda As Integer, ByVal EstaFamilia As String, _
                                ByVal DondeImprime As String, Optional ByVal EstaImpresora As String = "", _
                                Optional ByRef Mensaje As String = "", Optional ByVal QuienEnvio As Integer = 0, Optional ByVal Copias As Integer = 1)
        ' In dataset mode the data source is the typed dataset. Master layouts (file name
        ' containing MAESTRA) get Mesas and Comandas for the table, or all rows when EsteIdMesa is
        ' 0, plus Empleados, productos and GrupoProductos; other layouts get the vComandas view.
        ' Tables are filled only while empty, so later calls on the same instance reuse the rows
        ' from the first fill.
        If ImprimeComandaConDataSet Then
            If EsteReporte.FileName.ToUpper.Contains("MAESTRA") Then
                If EsteIdMesa <> 0 Then
                    If icDataSet.Mesas.Rows.Count = 0 Then
                        mesasTA.FillByUnaMesa(icDataSet.Mesas, EsteIdMesa)
                    End If
                    If icDataSet.Comandas.Rows.Count = 0 Then
                        comandasTA.FillByMesa(icDataSet.Comandas, EsteIdMesa)
                    End If
                Else
                    If icDataSet.Comandas.Rows.Count = 0 Then
                        comandasTA.Fill(icDataSet.Comandas)
                    End If
                    If icDataSet.Mesas.Rows.Count = 0 Then
                        mesasTA.Fill(icDataSet.Mesas)
                    End If
                End If
                If icDataSet.Empleados.Rows.Count = 0 Then
                    empleadosTA.Fill(icDataSet.Empleados)
                End If
                If icDataSet.productos.Rows.Count = 0 Then
                    productosTA.Fill(icDataSet.productos)
                End If
                If icDataSet.GrupoProductos.Rows.Count = 0 Then
                    gruposTA.Fill(icDataSet.GrupoProductos)
                End If
                EsteReporte.SetDataSource(icDataSet)
            Else
                If icDataSet.vComandas.Rows.Count = 0 Then
                    vComandas.Fill(icDataSet.vComandas)
                End If
                EsteReporte.SetDataSource(icDataSet)
            End If
        End If

        Dim parametroFields As New ArrayList

        ' The report is refreshed before the parameter values are set. LlenaParametros then sets
        ' them one at a time, and each named parameter must exist in the layout or the lookup by
        ' name fails.
        EsteReporte.Refresh()
        parametroFields.Add(EsteIdMesa)
        LlenaParametros(EsteReporte, parametroFields, "EsteIdMesa")
        parametroFields.Clear()

        ' Header values come from the loaded parameters: NomResto from parameter 1, and
        ' DatosFiscales from parameters 2 and 3 joined by a line break.
        parametroFields.Add(LeeParametro(1))
        LlenaParametros(EsteReporte, parametroFields, "NomResto")
        parametroFields.Clear()

        parametroFields.Add(LeeParametro(2) & vbCrLf & LeeParametro(3))
        LlenaParametros(EsteReporte, parametroFields, "DatosFiscales")
        parametroFields.Clear()

        parametroFields.Add(EstaImpresora)
        LlenaParametros(EsteReporte, parametroFields, "EstaImpresora")
        parametroFields.Clear()

        parametroFields.Add(NoCaja)
        LlenaParametros(EsteReporte, parametroFields, "EstaCaja")
        parametroFields.Clear()

        parametroFields.Add(EsteIdComanda)
        LlenaParametros(EsteReporte, parametroFields, "IdComanda")
        parametroFields.Clear()

        parametroFields.Add(EstaFamilia)
        LlenaParametros(EsteReporte, parametroFields, "EstaFamilia")
        parametroFields.Clear()

        ' QuienEnvio is set only when the layout defines it, so layouts without that parameter
        ' still work.
        For Each myParameterField As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition In EsteReporte.DataDefinition.ParameterFields
            If myParameterField.Name = "QuienEnvio" Then
                parametroFields.Add(QuienEnvio)
                LlenaParametros(EsteReporte, parametroFields, "QuienEnvio")
                parametroFields.Clear()
            End If
        Next

        ' An empty DondeImprime configures the report without printing. Each PrintToPrinter call
        ' prints one copy and is repeated Copias times. A failure stops the remaining copies and
        ' is returned through Mensaje, whose length callers test.
        If DondeImprime <> "" Then
            Try
                EsteReporte.PrintOptions.PrinterName = DondeImprime
                For n As Integer = 1 To Copias
                    EsteReporte.PrintToPrinter(1, False, 0, 0)
                Next
            Catch ex As Exception
                Mensaje = "Error al imprimir en " & EstaImpresora & vbCrLf & ex.Message
                LogErrores.EscribeError(Mensaje, "O")
            End Try
        End If
    End Sub

    Public Sub LlenaParametros(ByVal myReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal myArrayList As ArrayList, ByVal ParFieldName As String)
        ' Applying an empty ParameterValues first clears any value left from an earlier print.
        ' Every list item is then added as a string discrete value, and the collection is applied
        ' again.
        Dim currentParameterValues As New CrystalDecisions.Shared.ParameterValues
        Dim myParameterFieldDefinitions As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions = _
                    myReportDocument.DataDefinition.ParameterFields

        'Obtain the ParameterFieldDefinition object
        Dim myParameterFieldDefinition As CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition = _
                myParameterFieldDefinitions(ParFieldName)
        myParameterFieldDefinition.ApplyCurrentValues(currentParameterValues)

        'Loops through the items in the ArrayList containing the passed in values
        'Creates a new instance of a ParameterDiscreteValue object for each value
        'And populates the properties based on the values in the ArrayList
        For Each valor As Object In myArrayList
            Dim myParameterDiscreteValue As New CrystalDecisions.Shared.ParameterDiscreteValue
            myParameterDiscreteValue.Value = valor.ToString
            currentParameterValues.Add(myParameterDiscreteValue)
        Next valor

        ' Apply the current values to the ParameterFieldDefinition.
        myParameterFieldDefinition.ApplyCurrentValues(currentParameterValues)
    End Sub

    Public Function RevisaServidorCheque(ByVal EsteReporte As CrystalDecisions.CrystalReports.Engine.ReportDocument) As Boolean
        ' Returns True only for a dataset-bound layout (the first table's server name contains
        ' DATASET) whose file name contains COMANDA or CHEQUE. A database-bound layout pointing to
        ' any server other than the configured one plus \SQLExpress is rebound to that server with
        ' integrated security, saved over its file and reloaded, so the check passes on later
        ' calls.
        Dim regreso As Boolean = False
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = EsteReporte.Database.Tables
        Dim elServidor As String = ""
        If myTables(0).LogOnInfo.ConnectionInfo.ServerName.ToUpper.Contains("DATASET") Then
            If EsteReporte.FileName.ToUpper.Contains("COMANDA") Then
                regreso = True
            End If
            If EsteReporte.FileName.ToUpper.Contains("CHEQUE") Then
                regreso = True
            End If
        Else
            elServidor = My.Settings.Servidor & "\SQLExpress"
            If myTables(0).LogOnInfo.ConnectionInfo.ServerName <> elServidor Then
                Dim myConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
                myConnectionInfo.ServerName = Trim(My.Settings.Servidor) & "\SQLExpress"
                myConnectionInfo.IntegratedSecurity = True
                SetDBLogonForReport(myConnectionInfo, EsteReporte)
                EsteReporte.SaveAs(EsteReporte.FileName, False)
                EsteReporte.Load(EsteReporte.FileName)
            End If
        End If
        Return regreso
    End Function

    Public Sub SetDBLogonForReport(ByVal myConnectionInfo As CrystalDecisions.Shared.ConnectionInfo, ByVal myReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        ' Every table of the report gets the same connection info, applied through that table's
        ' own TableLogOnInfo.
        Dim myTables As CrystalDecisions.CrystalReports.Engine.Tables = myReportDocument.Database.Tables
        For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In myTables
            Dim myTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = myTable.LogOnInfo
            myTableLogonInfo.ConnectionInfo = myConnectionInfo
            myTable.ApplyLogOnInfo(myTableLogonInfo)
        Next myTable
    End Sub

    Public Function VeImpresoras() As List(Of String)
        ' Returns the names of the printers installed on this machine, in the order
        ' PrinterSettings.InstalledPrinters lists them.
        Dim StringDeRegreso As New List(Of String)
        Dim sPrinters As String
        For n As Integer = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            sPrinters = System.Drawing.Printing.PrinterSettings.InstalledPrinters(n)
            StringDeRegreso.Add(sPrinters)
        Next
        Return StringDeRegreso
    End Function

#Region "Paquetes"

    ''' <summary>
    ''' Edita un paquete en la BD
    ''' </summary>
    Public Function EditaPaquete(ByVal EsteIdMesa As Integer, ByVal EsteNumCheque As Integer, ByVal EsteStatusMesa As Integer, ByVal EsteIdComanda As Integer, ByVal IdEmpleado As Integer, _
                                    ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal ProductosDeUnPaquete() As CyravanLocalWS.Paquete, _
                                    ByVal NuevaComanda As Boolean) As RespuestaComandas
        ' Saves a package as one principal row plus one row per component, replacing the old
        ' package when EsteIdComanda is non-zero. Components carry no amount. Depending on the
        ' product's flags, the principal's amount is the caller's Monto, the most expensive
        ' component's list price, or the sum of the components' list prices.
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.IdComanda = 0
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.NuevoIdMesa = 0

        ' An empty selection is refused before any database access.
        If ProductosDeUnPaquete.Length = 0 Then
            EstaRespuesta.MensajeError = "No hay productos seleccionados para el paquete !!!"
            Return EstaRespuesta
        End If

        Dim miMesa As New BLL.Mesas
        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(EsteIdMesa, EsteStatusMesa, EsteNumCheque)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        Dim IdCaja As Integer = 0
        miMesa.TraeCaja(EsteIdMesa, 0, IdCaja)

        Dim Consulta As String = ""

        'LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        Dim IdMesaChecada As Integer = g.ChecaSiHayQueCancelarCheque(EsteIdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede editar paquete porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> EsteIdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                EsteIdMesa = IdMesaChecada
            End If
        End If

        Dim unaComanda As New CyravanLocalWS.Paquete
        ' The first element flagged Principal becomes the principal row; all other elements become
        ' components.
        For Each unProducto As CyravanLocalWS.Paquete In ProductosDeUnPaquete
            If unProducto.Principal Then
                unaComanda = unProducto
                Exit For
            End If
        Next

        ' Refuses the package when no usable principal product was found.
        If unaComanda.IdProducto = 0 Then
            EstaRespuesta.MensajeError = "No se encontró paquete !!!"
            Return EstaRespuesta
        End If

        ' NumComanda follows the same rule as for single products: it is shared with the table's
        ' other unsent lines and is new after a print.
        Dim NumComanda As Integer = TraeNumeroDeComanda(EsteIdMesa, NuevaComanda)

        cmd.CommandText = "SELECT ElMasCaro, SumaProductos FROM Productos WHERE IdProducto = " & unaComanda.IdProducto

        cmd.Connection = conn
        ' elMas is 0 to keep the caller's Monto, 1 for the most expensive component and 2 for the
        ' sum of the components. SumaProductos is checked second, so it wins when both flags are
        ' set.
        Dim elMas As Integer = 0
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    If Not IsDBNull(r("ElMasCaro")) Then
                        If r("ElMasCaro") Then
                            elMas = 1
                        End If
                    End If
                    If Not IsDBNull(r("SumaProductos")) Then
                        If r("SumaProductos") Then
                            elMas = 2
                        End If
                    End If
                End While
            End If
        Catch ex As Exception
            LogErrores.EscribeError("Error EditaPaquete lee Productos" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError = "Error al leer Paquete" & vbCrLf & ex.Message
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        ' The principal is inserted with Cantidad 1, the product's list Precio, the caller's Monto
        ' and IVA from the product's rate. Enviada is set now, but QueHizo is 0, so ImprimeComanda
        ' still prints it.
        Consulta = "INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, " & _
                                    "Precio, Descuento, Monto, IVA, IEPS, " & _
                                    "IdEmpleado, QueHizo, AQueHora, Tiempo, Persona, Enviada, " & _
                                    "Modificadores, CodigosModificadores, EsPaquete, IdComandaPaquete ) " & _
                                "SELECT " & EsteIdMesa & "," & NumComanda & ", " & unaComanda.IdProducto & ", 1, Precio, 0, " & _
                                unaComanda.Monto & ", ROUND(" & unaComanda.Monto & " - (" & unaComanda.Monto & "/(1 + Iva)),2), " & _
                                "0, " & IdEmpleado & ", 0, GETDATE(), " & Tiempo & ", " & Persona & ", GETDATE(), " & _
                                "'', '', 1, 0 FROM Productos WHERE IdProducto = " & unaComanda.IdProducto & "; "

        ' @IdPrincipal holds the new principal's identity for the component inserts and is
        ' returned at the end of the batch.
        Consulta &= "DECLARE @IdPrincipal int; " & _
                    "SELECT @IdPrincipal = SCOPE_IDENTITY(); "

        Dim NumParametro As Integer = 0
        cmd.Parameters.Clear()
        ' Components get Monto, IVA and IEPS 0 and point to @IdPrincipal. Their modifiers use
        ' numbered parameters (@Mod0/@Cod0, @Mod1/@Cod1 and so on), counting only components.
        For Each unProducto As CyravanLocalWS.Paquete In ProductosDeUnPaquete
            If Not unProducto.Principal Then
                Consulta &= "INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, " & _
                                                "Precio, Descuento, Monto, IVA, IEPS, " & _
                                                "IdEmpleado, QueHizo, AQueHora, Tiempo, Persona, Enviada, " & _
                                                "Modificadores, CodigosModificadores, EsPaquete, IdComandaPaquete ) " & _
                                            "SELECT  " & EsteIdMesa & "," & NumComanda & ", " & unProducto.IdProducto & ", " & unProducto.Cantidad & ", " & _
                                            "Precio, 0, 0, 0, 0, " & IdEmpleado & ", 0, GETDATE(), " & Tiempo & ", " & Persona & ", GETDATE(), " & _
                                            "@Mod" & NumParametro & ", @Cod" & NumParametro & ", 1, @IdPrincipal FROM Productos " & _
                                            "WHERE IdProducto = " & unProducto.IdProducto & "; "
                cmd.Parameters.AddWithValue("@Mod" & NumParametro, If(unProducto.Modificadores, ""))
                cmd.Parameters.AddWithValue("@Cod" & NumParametro, If(unProducto.CodigosModificadores, ""))
                NumParametro += 1
            End If
        Next

        Dim IdComandaPrincipal As Integer = 0

        Try
            conn.Open()

            ' When editing, the old principal and its components are deleted on the same open
            ' connection before the new batch runs, so the package is replaced rather than
            ' duplicated.
            If EsteIdComanda <> 0 Then
                cmd.CommandText = "DELETE Comandas WHERE IdComanda = " & EsteIdComanda & " OR IdComandaPaquete = " & EsteIdComanda
                cmd.ExecuteNonQuery()
            End If

            Consulta &= "SELECT @IdPrincipal"
            cmd.CommandText = Consulta

            ' The batch's last SELECT returns the new principal's IdComanda.
            IdComandaPrincipal = cmd.ExecuteScalar

            cmd.CommandText = ""

            ' For example, components with list prices 50 and 80 give Monto 80 when elMas is 1 and
            ' 130 when it is 2. Each component row is counted once, whatever its Cantidad.
            If elMas = 1 Then
                cmd.CommandText = "UPDATE Comandas SET Monto = " & _
                                    "(SELECT MAX(P.Precio) FROM Productos P INNER JOIN Comandas C ON P.IdProducto = C.IdProducto WHERE IdComandaPaquete = " & IdComandaPrincipal & ") " & _
                                    "WHERE IdComanda = " & IdComandaPrincipal & "; "

            ElseIf elMas = 2 Then
                cmd.CommandText = "UPDATE Comandas SET Monto = " & _
                                     "(SELECT SUM(P.Precio) FROM Productos P INNER JOIN Comandas C ON P.IdProducto = C.IdProducto WHERE IdComandaPaquete = " & IdComandaPrincipal & ") " & _
                                     "WHERE IdComanda = " & IdComandaPrincipal & "; "
            End If

            If cmd.CommandText.Length > 0 Then
                cmd.ExecuteNonQuery()

                ' After repricing, Precio is set equal to Monto and IVA is recomputed from the
                ' product's rate: Monto 130 at rate 0.16 gives 130 - ROUND(130 / 1.16, 2) = 17.93.
                cmd.CommandText = "UPDATE Comandas SET Precio = Monto, IVA = Monto - ROUND( Monto/(1 + p.IVA), 2) " & _
                                    "FROM Comandas C INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                "WHERE IdComanda = " & IdComandaPrincipal

                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            LogErrores.EscribeError("Error EditaPaquete" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError = "Error al agregar producto !!!" & vbCrLf & ex.Message & "\n" & Consulta
        Finally
            ' Totals are recomputed even after a failure, so Mesas reflects whatever part of the
            ' batch ran.
            SumaMesa(EsteIdMesa)

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Repite un paquete
    ''' </summary>
    Public Function RepitePaquete(ByVal EsteIdMesa As Integer, ByVal EsteNumCheque As Integer, ByVal EsteStatusMesa As Integer, ByVal EsteIdComanda As Integer, ByVal IdEmpleado As Integer, _
                                 ByVal NuevaComanda As Boolean) As RespuestaComandas
        ' Copies an existing package into the table as a new ticket line. The principal keeps its
        ' Precio, Monto, IVA and IEPS with Cantidad 1, and each component keeps its product,
        ' Cantidad and modifiers with zero amounts. Tiempo and Persona are taken from the source
        ' rows, and the caller's IdEmpleado is written on every copy.
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.IdComanda = 0
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.NuevoIdMesa = 0

        Dim miMesa As New BLL.Mesas
        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(EsteIdMesa, EsteStatusMesa, EsteNumCheque)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        Dim IdMesaChecada As Integer = g.ChecaSiHayQueCancelarCheque(EsteIdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede repetir el Paquete porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> EsteIdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                EsteIdMesa = IdMesaChecada
            End If
        End If

        Dim IdCaja As Integer = 0
        miMesa.TraeCaja(EsteIdMesa, 0, IdCaja)

        Dim Consulta As String = ""
        Dim NumComanda As Integer
        NumComanda = TraeNumeroDeComanda(EsteIdMesa, NuevaComanda)

        cmd.Connection = conn

        ' ORDER BY IdComanda reads the principal first, since it is inserted before its
        ' components. Its statements therefore start the batch and declare @IdPrincipal before any
        ' component refers to it.
        cmd.CommandText = "Select * FROM Comandas WHERE IdComanda = " & EsteIdComanda & " Or IdComandaPaquete = " & EsteIdComanda & " ORDER BY IdComanda"
        Dim valores As New List(Of String)
        Try
            conn.Open()

            r = cmd.ExecuteReader
            Consulta = ""
            If r.HasRows Then
                While r.Read
                    ' The main row is copied with its Precio, Monto, IVA and IEPS but with
                    ' Cantidad 1. Consulta is assigned here, not appended, so the batch starts with
                    ' this row.
                    If r("IdComandaPaquete") = 0 Then
                        Consulta = "INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, " & _
                                                        "Precio, Descuento, Monto, IVA, IEPS, " & _
                                                        "IdEmpleado, QueHizo, AQueHora, Tiempo, Persona, Enviada, " & _
                                                        "Modificadores, CodigosModificadores, EsPaquete, IdComandaPaquete ) " & _
                                                    "VALUES( " & EsteIdMesa & "," & NumComanda & ", " & r("IdProducto") & ", 1, " & _
                                                    r("Precio") & ", 0, " & r("Monto") & ", " & _
                                                    r("IVA") & ", " & r("IEPS") & ", " & IdEmpleado & ", 0, GETDATE(), " & _
                                                    r("Tiempo") & ", " & r("Persona") & ", GETDATE(), " & _
                                                    "'', '', " & "1, 0 );"

                        Consulta &= "DECLARE @IdPrincipal int; " & _
                                    "SELECT @IdPrincipal = SCOPE_IDENTITY(); "
                    Else
                        ' Each component adds two values, named @Par plus the current count: the
                        ' first component uses @Par0 and @Par1, the second @Par2 and @Par3.
                        Consulta &= "INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, " & _
                                                        "Precio, Descuento, Monto, IVA, IEPS, " & _
                                                        "IdEmpleado, QueHizo, AQueHora, Tiempo, Persona, Enviada, " & _
                                                        "Modificadores, CodigosModificadores, EsPaquete, IdComandaPaquete ) " & _
                                                    "VALUES( " & EsteIdMesa & "," & NumComanda & ", " & r("IdProducto") & ", " & r("Cantidad") & ", " & _
                                                    "0, 0, 0, 0, 0, " & IdEmpleado & ", 0, GETDATE(), " & _
                                                    r("Tiempo") & ", " & r("Persona") & ", GETDATE(), " & _
                                                    "@Par" & valores.Count & ", @Par" & valores.Count + 1 & ", " & _
                                                    "1, @IdPrincipal); "
                        valores.Add(r("Modificadores").ToString)
                        valores.Add(r("CodigosModificadores").ToString)
                    End If
                End While
            End If
            r.Close()

            ' Parameters are bound after the reader closes, by index, matching the names built in
            ' the loop.
            cmd.Parameters.Clear()
            For n As Integer = 0 To valores.Count - 1
                cmd.Parameters.AddWithValue("@Par" & n, valores(n))
            Next
            cmd.CommandText = Consulta
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            LogErrores.EscribeError("Error RepitePaquete" & vbCrLf & ex.Message, "O")
            EstaRespuesta.MensajeError = "Error al repetir paquete !!!" & vbCrLf & ex.Message & "\n" & Consulta
        Finally
            ' Totals are recomputed whether or not the batch succeeded.
            SumaMesa(EsteIdMesa)

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        Return EstaRespuesta
    End Function

#End Region

    ''' <summary>
    ''' Divide un producto entre varias personas
    ''' </summary>
    Public Function DivideProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, _
                                   ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, _
                                   ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, _
                                   ByVal QueHizo As Integer, ByVal EntrePersonas() As Integer) As RespuestaComandas
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.IdComanda = 0

        ' Each element of EntrePersonas is the Persona of one share, so the array length is the
        ' number of shares.
        Dim Personas As Integer = EntrePersonas.Length
        '  LOS ARRAY EMPIEZAN EL CUENTE DESDE CERO, DE AHI EL < NO <= AL TAMAÑO
        If Personas < 2 Then
            EstaRespuesta.MensajeError = "No se pudo dividir el producto, personas insuficientes !!!"
            Return EstaRespuesta
        End If

        '   PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim miMesa As New BLL.Mesas

        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        EstaRespuesta.NuevoIdMesa = 0

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        Dim IdMesaChecada As Integer = 0
        IdMesaChecada = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se puede dividir producto porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> IdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                IdMesa = IdMesaChecada
            End If
        End If

        EstaRespuesta.MensajeError = ProductoNoModificado(IdComanda, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        Dim IdCaja As Integer = 0
        Me.m.TraeCaja(IdMesa, 0, IdCaja)

        ' Writes go through this second connection because the shared one is busy with the open
        ' reader on the row.
        Dim conn1 As New System.Data.SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd1 As New System.Data.SqlClient.SqlCommand
        cmd1.Connection = conn1

        cmd.Connection = conn
        'LEE LA COMANDA PARA SU DESPLIEGUE
        cmd.CommandText = "SELECT * FROM Comandas WHERE IdComanda = " & IdComanda

        Dim monto As Double = 0
        Dim iva As Double = 0
        Dim ieps As Double = 0
        Dim cantidad As Double = 0
        Dim descuento As Double = 0
        Dim montoPorPersona As Double = 0
        Dim ivaPorPersona As Double = 0
        Dim iepsPorPersona As Double = 0
        Dim cantidadPorPersona As Double = 0
        Dim descuentoPorPersona As Double = 0
        Try
            conn.Open()
            conn1.Open()
            r = cmd.ExecuteReader
            If r.HasRows Then
                While r.Read
                    monto = r("Monto")
                    iva = r("IVA")
                    ieps = r("IEPS")
                    cantidad = r("Cantidad")
                    descuento = r("Descuento")
                    ' Each share is rounded to two decimals, and the last share takes whatever
                    ' remains, so the parts add up exactly. For example, Monto 100 split among 3
                    ' gives 33.33, 33.33 and 33.34, and Cantidad 1 gives 0.33, 0.33 and 0.34.
                    montoPorPersona = Math.Round(monto / Personas, 2)
                    ivaPorPersona = Math.Round(iva / Personas, 2)
                    iepsPorPersona = Math.Round(ieps / Personas, 2)
                    cantidadPorPersona = Math.Round(r("Cantidad") / Personas, 2)
                    descuentoPorPersona = Math.Round(r("Descuento") / Personas, 2)
                    For b As Integer = 0 To Personas - 1
                        If b = Personas - 1 Then
                            montoPorPersona = monto
                            ivaPorPersona = iva
                            iepsPorPersona = ieps
                            cantidadPorPersona = cantidad
                            descuentoPorPersona = descuento
                        End If

                        ' Each share copies the original row (NumComanda, product, Precio,
                        ' QueHizo, Tiempo and package fields) with that share's amounts and
                        ' Persona. Only the first share keeps the modifiers; the others get empty
                        ' ones.
                        cmd1.CommandText = "DECLARE @Id int; " & _
                                            "INSERT INTO Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, " & _
                                            "Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, " & _
                                            "Tiempo, CodigosModificadores, Persona, IEPS, EsPaquete, IdComandaPaquete) " & _
                                            "SELECT " & IdMesa & "," & r("NumComanda") & ", IdProducto, " & cantidadPorPersona & ", Precio, " & _
                                            descuentoPorPersona & ", " & montoPorPersona & ", " & ivaPorPersona & " , " & _
                                            IdEmpleado & ", QueHizo, GETDATE(), "
                        If b = 0 Then
                            cmd1.CommandText &= "Modificadores ,Tiempo, CodigosModificadores, "
                        Else
                            cmd1.CommandText &= "'',Tiempo,'', "
                        End If
                        cmd1.CommandText &= EntrePersonas(b) & ", " & iepsPorPersona & ", EsPaquete, IdComandaPaquete FROM Comandas " & _
                                            "WHERE IdComanda = " & IdComanda & "; SELECT @Id = SCOPE_IDENTITY(); "
                        ' For a package, the components are copied once, attached to the first
                        ' share through @Id and given its Persona; they keep their own amounts.
                        If r("EsPaquete") And b = 0 Then
                            cmd1.CommandText &= "INSERT Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, " & _
                                                "Descuento, Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, " & _
                                                "Tiempo, CodigosModificadores, Persona, IEPS, EsPaquete, IdComandaPaquete) " & _
                                                "SELECT IdMesa, NumComanda, IdProducto, Cantidad, Precio, " & _
                                                        "Descuento, Monto, IVA, IdEmpleado, QueHizo, GETDATE(), Modificadores, " & _
                                                        "Tiempo, CodigosModificadores, " & EntrePersonas(b) & ", IEPS, EsPaquete, @Id " & _
                                                "FROM Comandas WHERE IdComandaPaquete = " & IdComanda
                        End If
                        cmd1.ExecuteNonQuery()

                        ' The running remainders shrink by each share, so the last iteration can
                        ' take them whole.
                        monto = monto - montoPorPersona
                        iva = iva - ivaPorPersona
                        ieps = ieps - iepsPorPersona
                        cantidad = cantidad - cantidadPorPersona
                        descuento = descuento - descuentoPorPersona
                    Next
                End While
                r.Close()

                ' The original row and its components are deleted only after all shares have been
                ' inserted.
                cmd1.CommandText = "DELETE Comandas WHERE IdComanda = " & IdComanda & " OR IdComandaPaquete = " & IdComanda
                cmd1.ExecuteNonQuery()
            End If
            r.Close()
        Catch ex As Exception
            IdMesa = 0
            EstaRespuesta.IdComanda = 0
            EstaRespuesta.MensajeError = "Error al dividir producto !!!" & vbCrLf & ex.Message
            LogErrores.EscribeError(EstaRespuesta.MensajeError, "O")
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Separa todas las cuentas por persona 
    '''   Si no le mandan una Persona determinada
    ''' </summary>
    Public Function SeparaCuentas(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdEmpleado As Integer, ByVal CualPersona As Integer) As RespuestaComandas
        Dim EstaRespuesta As New RespuestaComandas
        EstaRespuesta.IdComanda = 0
        EstaRespuesta.MensajeError = ""
        EstaRespuesta.NuevoIdMesa = 0

        '   PRIMERO CHECAR QUE NO HAYA CAMBIADO EL ESTATUS DE LA MESA O EL NUMERO DE CHEQUE
        '  CASO CONTRARIO, AVISA Y SALE
        Dim miMesa As New BLL.Mesas

        EstaRespuesta.MensajeError = miMesa.ChecaMismoEstatusMesa(IdMesa, StatusMesa, NumCheque)

        If EstaRespuesta.MensajeError.Length > 0 Then
            Return EstaRespuesta
        End If

        'SI LA MESA ES PARA LLEVAR HAY QUE VER SI ESTA CERRADA Y SI TODAS SUS COMANDAS SE PUEDEN COMPENSAR !!!
        Dim IdMesaChecada As Integer = 0
        IdMesaChecada = g.ChecaSiHayQueCancelarCheque(IdMesa, 0)
        If IdMesaChecada = -1 Then
            'ESTA MAL, PUES NO SE PUEDE AGREGAR UN PRODUCTO A LA MESA PARA LLEVAR PORQUE YA ESTA COBRADA
            EstaRespuesta.MensajeError = "No se pueden separar las cuentas porque la Mesa está cerrada y ya tiene algún pago !!!"
            Return EstaRespuesta
        Else
            If IdMesaChecada <> IdMesa Then
                EstaRespuesta.NuevoIdMesa = IdMesaChecada
                IdMesa = IdMesaChecada
            End If
        End If
        ' With CualPersona 0, every person from 2 up to the highest Persona is moved to a table of
        ' their own, and person 1 stays. Persons with no rows are skipped inside
        ' EjecutaSeparaMesa; for example, a table with Personas 1, 2 and 4 gives new tables for 2
        ' and 4.
        If CualPersona = 0 Then
            'HAY QUE SEPARAR CADA PERSONA EN UNA NUEVA MESA
            cmd.CommandText = "SELECT MAX(Persona) FROM Comandas WHERE IdMesa = " & IdMesa
            cmd.Connection = conn

            Dim ultimaPersona As Integer = 0
            Try
                conn.Open()
                ' A table with no rows yields NULL, whose conversion to Integer throws. The Catch
                ' then sets 0, and nothing is separated.
                ultimaPersona = cmd.ExecuteScalar
            Catch ex As Exception
                LogErrores.EscribeError("Error SeparaCuentas" & vbCrLf & ex.Message, "O")
                ultimaPersona = 0
            Finally
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End Try

            For p As Integer = 2 To ultimaPersona
                ' Messages from each person are appended, so a failure for one person does not
                ' stop the others.
                EstaRespuesta.MensajeError &= EjecutaSeparaMesa(p, IdEmpleado, IdMesa)
            Next
        Else
            EstaRespuesta.MensajeError = EjecutaSeparaMesa(CualPersona, IdEmpleado, IdMesa)
        End If

        ' Re-totals the original table after the moves; each new table got its totals inside its
        ' own batch.
        SumaMesa(IdMesa)

        Return EstaRespuesta
    End Function

    ''' <summary>
    ''' Separa los productos de una persona en una nueva Mesa
    ''' </summary>
    Private Function EjecutaSeparaMesa(ByVal CualPersona As Integer, ByVal IdEmpleado As Integer, ByVal EsteIdMesa As Integer) As String
        ' Returns an empty string on success, otherwise the error text, which is also logged. It
        ' uses its own connection, independent of the shared one.
        Dim respuesta As String = ""
        Dim conn1 As New System.Data.SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd1 As New System.Data.SqlClient.SqlCommand
        cmd1.Connection = conn1

        ' Everything runs in one batch, and only when the person has rows on this table. The new
        ' table copies the original's header, with Personas 1 and a name made of the first 7
        ' characters of Mesa, a dot and the person as two digits. Example: Mesa "Terraza12" with
        ' person 3 gives "Terraza.03", and person 123 gives "Terraza.23". Moved rows become
        ' Persona 1. The new table's Total, Descuento, IVA and IEPS are summed from them, its
        ' IdDescuento and Propina are 0, and the original's Personas is recounted from the rows that remain.
        cmd1.CommandText = "DECLARE @NuevoId int; " & _
                            "IF ((SELECT COUNT(*) FROM Comandas WHERE IdMesa = " & EsteIdMesa & " AND Persona = " & CualPersona & ") > 0) BEGIN " & _
                            "INSERT Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, " & vbCrLf & _
                            "                            Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, " & vbCrLf & _
                            "                            IdDescuento, HoraPago, IdCliente, CambioAMesa, QuienAutoriza, IEPS, IdPrecioEspecial) " & _
                            "SELECT NumCheque, FechaDelDia, LEFT(Mesa, 7) + '.' + RIGHT('00' + '" & CualPersona & "',2), " & vbCrLf & _
                            "                            FechaHora, 1, " & IdEmpleado & ", " & vbCrLf & _
                            "                            Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, " & vbCrLf & _
                            "                            IdDescuento, HoraPago, IdCliente, CambioAMesa, QuienAutoriza, IEPS, IdPrecioEspecial " & _
                            "FROM Mesas WHERE IdMesa = " & EsteIdMesa & "; SELECT @NuevoId = SCOPE_IDENTITY(); " & _
                            "UPDATE Comandas SET IdMesa = @NuevoId, Persona = 1 WHERE IdMesa = " & EsteIdMesa & _
                            " AND Persona = " & CualPersona & "; " & _
                            "UPDATE Mesas SET Total = (SELECT SUM(Monto) FROM Comandas WHERE IdMesa = @NuevoId), " & _
                            "Descuento = (SELECT SUM(Descuento) FROM Comandas WHERE IdMesa = @NuevoId), IdDescuento = 0, Propina = 0, " & _
                            "IVA = (SELECT SUM(IVA) FROM Comandas WHERE IdMesa = @NuevoId), " & _
                            "IEPS = (SELECT SUM(IEPS) FROM Comandas WHERE IdMesa = @NuevoId) " & _
                            "WHERE IdMesa = @NuevoId; " & _
                            "UPDATE Mesas SET Personas = (SELECT COUNT(DISTINCT Persona) FROM Comandas WHERE IdMesa = " & EsteIdMesa & ") " & _
                            "WHERE IdMesa = " & EsteIdMesa & "; " & _
                           "END"

        cmd1.Connection = conn1
        Try
            conn1.Open()
            cmd1.ExecuteNonQuery()
        Catch ex As Exception
            respuesta = "No se pudo separar la cuenta de la persona " & CualPersona & " (IdMesa " & EsteIdMesa & ")\n" & ex.Message
            LogErrores.EscribeError(respuesta, "O")
        Finally
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try

        Return respuesta
    End Function

    ''' <summary>
    ''' Meter al historial de comandas Canceladas o borradas
    ''' </summary>
    Public Sub RegistraEnCancelacionComandas(ByVal IdEmpleado As Integer, ByVal IdMotivo As Integer, ByVal IdComanda As Integer, ByVal QueHizo As Integer, _
                                             ByVal Descuento As Double, ByVal IdDescuento As Integer, ByVal IdMesa As Integer, ByVal Cantidad As Double)
        ' Writes audit rows into CancelacionComandas in one of three forms, chosen by IdMesa and
        ' IdMotivo. Errors are logged together with the SQL text and are not reported to the
        ' caller.
        Dim conn2 As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd2 As New SqlClient.SqlCommand
        cmd2.Connection = conn2
        ' Table-level form: IdComanda and NumComanda are 0, the IdProducto column holds
        ' IdDescuento and NomProducto holds the discount's description, with the given Descuento
        ' as the amount. The INNER JOINs require the employee, the discount and the table's caja
        ' to exist, or nothing is written.
        If IdMesa <> 0 Then
            cmd2.CommandText = "INSERT INTO CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, " & _
                                    "Mesa, NumComanda, IdProducto, NomProducto, " & _
                                    "Cantidad, Precio, Descuento, " & _
                                    "Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, " & _
                                    "Modificadores, IdMotivo, Motivo, ComandaImpresa, " & _
                                    "HoraEnvio) SELECT M.IdCaja, Cajas.Descripcion, 0, M.IdMesa, " & _
                                    "Mesa, 0, " & IdDescuento & ", DescripcionDescuento, 0, 0, " & Descuento & ", 0, 0, E.IdEmpleado, " & _
                                    "Apellidos + ' ' + Nombre, " & QueHizo & ", GETDATE(), '', " & _
                                    "CASE WHEN Motivos.IdMotivo IS NULL THEN 0 ELSE IdMotivo END, " & _
                                    "CASE WHEN Motivos.IdMotivo IS NULL THEN '' ELSE Motivo END, " & _
                                    "0, NULL " & _
                                "FROM Mesas M INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " " & _
                                "INNER JOIN Descuentos D ON D.IdDescuento = " & IdDescuento & " " & _
                                "LEFT JOIN Motivos ON Motivos.IdMotivo = " & IdMotivo & " " & _
                                "INNER JOIN Cajas ON M.IdCaja = Cajas.IdCaja " & _
                                "WHERE IdMesa = " & IdMesa & "; "
        Else
            ' Negative-quantity form: Cantidad comes from the argument, Monto is Precio * Cantidad
            ' and IVA uses the product's rate. For example, Precio 50, Cantidad -2 and rate 0.16
            ' give Monto -100 and IVA -100 - ROUND(-100 / 1.16, 2) = -13.79. ComandaImpresa is 1
            ' when the row is already at QueHizo 6.
            If IdMotivo = -1 Then
                cmd2.CommandText = "INSERT INTO CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, " & _
                                    "Mesa, NumComanda, IdProducto, NomProducto, " & _
                                    "Cantidad, Precio, Descuento, " & _
                                    "Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, " & _
                                    "Modificadores, IdMotivo, Motivo, ComandaImpresa, " & _
                                    "HoraEnvio) SELECT M.IdCaja, Cajas.Descripcion, IdComanda, C.IdMesa, " & _
                                    "Mesa, NumComanda, C.IdProducto, NomProducto, " & Cantidad & ", C.Precio, 0, C.Precio * " & Cantidad & ", (C.Precio * " & Cantidad & ") - ROUND(C.Precio * " & Cantidad & "/(1 + P.iva),2), E.IdEmpleado, " & _
                                    "Apellidos + ' ' + Nombre, " & QueHizo & ", GETDATE(), Modificadores, " & _
                                    "0, " & _
                                    "'Producto en Negativo', " & _
                                    "CASE WHEN C.QueHizo = 6 THEN 1 ELSE 0 END, Enviada " & _
                                "FROM Comandas C INNER JOIN Mesas M ON C.IdMesa = M.IdMesa " & _
                                "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                "INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " " & _
                                "LEFT JOIN Motivos ON Motivos.IdMotivo = " & IdMotivo & " " & _
                                "INNER JOIN Cajas ON M.IdCaja = Cajas.IdCaja " & _
                                "WHERE IdComanda = " & IdComanda & "; " & _
                                "IF ((SELECT QueHizo FROM Comandas WHERE IdComanda = " & IdComanda & ") = 6) " & _
                                    "INSERT INTO CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, " & _
                                            "Mesa, NumComanda, IdProducto, NomProducto, " & _
                                            "Cantidad, Precio, Descuento, " & _
                                            "Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, " & _
                                            "Modificadores, IdMotivo, Motivo, ComandaImpresa, " & _
                                            "HoraEnvio) SELECT M.IdCaja, Cajas.Descripcion, IdComanda, C.IdMesa, " & _
                                            "Mesa, NumComanda, C.IdProducto, NomProducto, " & _
                                            "Cantidad, C.Precio, C.Descuento, " & _
                                            "Monto, C.IVA, E.IdEmpleado, " & _
                                            "Apellidos + ' ' + Nombre, 7, GETDATE(), Modificadores, 0, " & _
                                            "'Edición de Comanda Impresa', 1, Enviada " & _
                                        "FROM Comandas C INNER JOIN Mesas M ON C.IdMesa = M.IdMesa " & _
                                            "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                            "INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " " & _
                                            "INNER JOIN Cajas ON M.IdCaja = Cajas.IdCaja " & _
                                        "WHERE IdComanda = " & IdComanda & "; "
            Else
                ' Motive form: copies the row's current values with the given Descuento and
                ' QueHizo, looking up the motive text by IdMotivo (0 and an empty text when it is
                ' not found). In both row-based forms, a row already at QueHizo 6 gets a second
                ' record with QueHizo 7 and the fixed text for an edit of a printed ticket.
                cmd2.CommandText = "INSERT INTO CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, " & _
                                        "Mesa, NumComanda, IdProducto, NomProducto, " & _
                                        "Cantidad, Precio, Descuento, " & _
                                        "Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, " & _
                                        "Modificadores, IdMotivo, Motivo, ComandaImpresa, " & _
                                        "HoraEnvio) SELECT M.IdCaja, Cajas.Descripcion, IdComanda, C.IdMesa, " & _
                                        "Mesa, NumComanda, C.IdProducto, NomProducto, " & _
                                        "Cantidad, C.Precio, " & Descuento & ", " & _
                                        "Monto, C.IVA, E.IdEmpleado, " & _
                                        "Apellidos + ' ' + Nombre, " & QueHizo & ", GETDATE(), Modificadores, " & _
                                        "CASE WHEN Motivos.IdMotivo IS NULL THEN 0 ELSE IdMotivo END, " & _
                                        "CASE WHEN Motivos.IdMotivo IS NULL THEN '' ELSE Motivo END, " & _
                                        "CASE WHEN C.QueHizo = 6 THEN 1 ELSE 0 END, Enviada " & _
                                    "FROM Comandas C INNER JOIN Mesas M ON C.IdMesa = M.IdMesa " & _
                                        "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                        "INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " " & _
                                        "LEFT JOIN Motivos ON Motivos.IdMotivo = " & IdMotivo & " " & _
                                        "INNER JOIN Cajas ON M.IdCaja = Cajas.IdCaja " & _
                                    "WHERE IdComanda = " & IdComanda & "; " & _
                                "IF ((SELECT QueHizo FROM Comandas WHERE IdComanda = " & IdComanda & ") = 6) " & _
                                    "INSERT INTO CancelacionComandas(IdCaja, Caja, IdComanda, IdMesa, " & _
                                            "Mesa, NumComanda, IdProducto, NomProducto, " & _
                                            "Cantidad, Precio, Descuento, " & _
                                            "Monto, IVA, IdEmpleado, Quien, QueHizo, AQueHora, " & _
                                            "Modificadores, IdMotivo, Motivo, ComandaImpresa, " & _
                                            "HoraEnvio) SELECT M.IdCaja, Cajas.Descripcion, IdComanda, C.IdMesa, " & _
                                            "Mesa, NumComanda, C.IdProducto, NomProducto, " & _
                                            "Cantidad, C.Precio, C.Descuento, " & _
                                            "Monto, C.IVA, E.IdEmpleado, " & _
                                            "Apellidos + ' ' + Nombre, 7, GETDATE(), Modificadores, 0, " & _
                                            "'Edición de Comanda Impresa', 1, Enviada " & _
                                        "FROM Comandas C INNER JOIN Mesas M ON C.IdMesa = M.IdMesa " & _
                                            "INNER JOIN Productos P ON C.IdProducto = P.IdProducto " & _
                                            "INNER JOIN Empleados E ON E.IdEmpleado = " & IdEmpleado & " " & _
                                            "INNER JOIN Cajas ON M.IdCaja = Cajas.IdCaja " & _
                                        "WHERE IdComanda = " & IdComanda & "; "
            End If
        End If
        Try
            conn2.Open()
            cmd2.ExecuteNonQuery()
        Catch ex As Exception
            LogErrores.EscribeError("Error RegistraEnCancelacionComandas " & cmd2.CommandText & vbCrLf & ex.Message, "O")
        Finally
            If conn2.State = ConnectionState.Open Then
                conn2.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Porque esta fucking madre no hace auto consistencia en la BD !!!
    ''' </summary>
    Public Function AgregaOQuitaGratis(ByVal idProducto As Integer, ByVal precio As Double, ByVal idMesa As Integer, ByVal idComanda As Integer) As String
        ' Keeps the free units of an N-for-M promotion (Descuentos of Tipo 3) in step with the
        ' paid units of a product on a table. It finds the active promotion, counts paid and free
        ' units inside the promotion window, and inserts or deletes free rows to match.
        Dim regreso As String = ""
        Dim conn1 As New System.Data.SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd1 As New System.Data.SqlClient.SqlCommand
        Dim r1 As SqlClient.SqlDataReader = Nothing
        cmd1.Connection = conn1

        'SE CHECA SI EL PRODUCTO ESTA ACTIVO COMO DESCUENTO NXM PARA PONER UNOS MAS O NO
        Dim misParametros As New Parametros
        ' Parameter 6 is read as a date with the day at positions 0-1, the month at 3-4 and the
        ' year at 6-9. Parameter 4 is read as an HH:mm cut hour.
        Dim DiasEnRanking As String = misParametros.LeeUnParametro(6).Valor
        Dim HoraDeCorte As String = misParametros.LeeUnParametro(4).Valor
        misParametros.LeeUnParametro(5)

        ' The current time and the cut time are placed on a fixed reference day, and a time
        ' earlier than the cut is moved to the next day, so times after midnight compare as later.
        ' For example, a cut of 06:00 and a current time of 02:30 give 02:30 on the next day.
        Dim HoraInicio As DateTime = "2006-01-01 " & HoraDeCorte
        Dim HoraFinal As DateTime = "2006-01-01 " & Now.ToString("HH:mm")

        If HoraFinal < HoraInicio Then
            HoraFinal = DateAdd(DateInterval.Day, 1, HoraFinal)
        End If

        ' Both window bounds start as the business date from parameter 6 with the current time;
        ' they are replaced for each promotion row below.
        Dim FechaOriginal As DateTime = New Date(DiasEnRanking.Substring(6, 4), DiasEnRanking.Substring(3, 2), _
                                                  DiasEnRanking.Substring(0, 2), Now.Hour, Now.Minute, Now.Second)

        Dim FechaComanda As DateTime = New Date(DiasEnRanking.Substring(6, 4), DiasEnRanking.Substring(3, 2), _
                                                  DiasEnRanking.Substring(0, 2), Now.Hour, Now.Minute, Now.Second)
        If FechaComanda.Hour < FechaOriginal.Hour Then
            FechaComanda = DateAdd(DateInterval.Day, 1, FechaComanda)
        End If

        ' Monday is day 1 and Sunday day 7. The number picks that character of DiasActivos, which
        ' must be '1'; on a Wednesday, for example, the third character is checked.
        Dim diaDeLaSemana As Integer = DatePart(DateInterval.Weekday, FechaOriginal, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)

        'PRODUCTO PARA PONER UNOS MAS
        Dim PorCada As Integer = 0
        Dim PonUnosMas As Integer = 0
        Dim laDescripcion As String = ""

        cmd1.CommandText = "SELECT Gratis, EnLaCompra, HoraInicial, HoraFinal, DescripcionDescuento FROM Productos P  " & _
                                "INNER JOIN DescuentosxHorario DxH ON P.IdProducto = DxH.IdProducto  " & _
                                "INNER JOIN Descuentos D ON DxH.IdDescuento = D.IdDescuento  " & _
                                "WHERE (p.Inactivo = 0 Or p.Inactivo IS NULL) " & _
                                "AND (D.Tipo = 3) AND (p.IdProducto = " & idProducto & ") " & _
                                "AND ('" & HoraFinal.ToString("yyyy-MM-dd HH:mm") & "' BETWEEN HoraInicial AND HoraFinal) " & _
                                    "AND (SUBSTRING(DiasActivos, CONVERT(int," & diaDeLaSemana & ") ,1) = '1')"
        '                                                                                         ^     
        '                                  LA FORMA EN QUE VB.NET CHECA EL NO DE DIA ES ASI -------|                                        
        Try
            conn1.Open()
            r1 = cmd1.ExecuteReader
            If r1.HasRows Then
                While r1.Read
                    PorCada = r1("EnLaCompra")
                    PonUnosMas = r1("gratis")
                    laDescripcion = r1("DescripcionDescuento")

                    ' The window runs from HoraInicial to HoraFinal on the business date, and when
                    ' it ends at an earlier hour it ends on the next day, as with 22:00 to 02:00.
                    ' When several rows match, the last one read wins.
                    FechaOriginal = FechaOriginal.ToString("yyyy-MM-dd") & " " & CDate(r1("HoraInicial").ToString).ToString("HH:mm")
                    FechaComanda = FechaComanda.ToString("yyyy-MM-dd") & " " & CDate(r1("HoraFinal").ToString).ToString("HH:mm")
                    If FechaComanda.Hour < FechaOriginal.Hour Then
                        FechaComanda = DateAdd(DateInterval.Day, 1, FechaComanda)
                    End If
                End While
            End If
            r1.Close()
        Catch ex As Exception
            regreso = "Error al buscar descuentos nxm" & vbCrLf & ex.Message
            LogErrores.EscribeError(regreso, "O")
        Finally
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try

        ' With no active promotion there is nothing to add or remove.
        If PorCada = 0 Or PonUnosMas = 0 Then
            Return regreso
        End If

        If regreso.Length > 0 Then
            Return regreso
        End If

        Dim Comprados As Integer = 0
        Dim Gratis As Integer = 0
        Dim Agregar As Integer = 0

        ' Paid units are rows of this product at exactly this Precio with a non-zero Monto, and
        ' free units are rows with Monto 0. Both counts cover only this table and the promotion
        ' window, judged by AQueHora.
        Dim TipoProductoCompra As String = "(IdProducto = " & idProducto & ") AND (Precio = " & precio & ") AND (Monto <> 0) " & _
                                    "AND (AQueHora >= '" & FechaOriginal.ToString("yyyy-MM-dd HH:mm") & "' AND AQueHora <= '" & FechaComanda.ToString("yyyy-MM-dd HH:mm") & "') " & _
                                    "AND IdMesa = " & idMesa
        Dim TipoProductoGratis As String = "(IdProducto = " & idProducto & ") AND (Monto = 0) " & _
                                    "AND (AQueHora >= '" & FechaOriginal.ToString("yyyy-MM-dd HH:mm") & "' AND AQueHora <= '" & FechaComanda.ToString("yyyy-MM-dd HH:mm") & "') " & _
                                    "AND IdMesa = " & idMesa

        'CHECA CUANTOS PRODUCTOS DE COMPRA ESTAN COMPRADOS Y CUANTOS GRATIS Y DETERMINA SI HAY QUE BORRAR, AGREGAR O NADA
        Try

            cmd1.CommandText = "SELECT SUM(Cantidad) FROM Comandas WHERE " & TipoProductoCompra
            conn1.Open()
            ' A table with no paid rows sums to NULL; the conversion throws, and the Catch sets 0.
            Comprados = cmd1.ExecuteScalar   'PRODUCTOS PARA PONER UNOS MAS COMPRADOS

        Catch ex As Exception
            LogErrores.EscribeError("Error en nxm" & vbCrLf & ex.Message & vbCrLf & cmd1.CommandText, "O")
            Comprados = 0
        Finally
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try

        If regreso.Length > 0 Then
            Return regreso
        End If

        Try
            cmd1.CommandText = "SELECT SUM(Cantidad) FROM Comandas WHERE " & TipoProductoGratis
            conn1.Open()
            Gratis = cmd1.ExecuteScalar   'PRODUCTOS GRATIS COMPRADOS
        Catch ex As Exception
            Gratis = 0
        Finally
            If conn1.State = ConnectionState.Open Then
                conn1.Close()
            End If
        End Try

        If regreso.Length > 0 Then
            Return regreso
        End If


        ' The result is free units owed minus free units present. With EnLaCompra 2 and Gratis 1,
        ' 5 paid and 1 free give Int(5 / 2) * 1 - 1 = 1 row to add, while 3 paid and 2 free give
        ' -1, one row to remove.
        Agregar = Int(Comprados / PorCada) * PonUnosMas - Gratis

        If Agregar = 0 Then
            'SI NO HAY PRODUCTOS POR AGREGAR SALE
            Return regreso
        End If

        'EL SISTEMA SE ENCARGARA DE AGREGARLOS O QUITARLOS
        '   UNO POR UNO
        '   SE USA EL IDCOMANDA PARA ACIERTO EN LA HORA

        Try
            ' One connection is opened for all the inserts or deletes of this call.
            conn1.Open()
        Catch ex As Exception
            regreso = "Error en nxm" & vbCrLf & ex.Message
            LogErrores.EscribeError(regreso, "O")
        End Try

        If Agregar > 0 Then
            cmd1.Parameters.Clear()
            cmd1.Parameters.AddWithValue("@Descripcion", vbCrLf & laDescripcion & vbCrLf)
            For y As Integer = 1 To Agregar
                Try
                    ' Each free row copies the triggering row with Cantidad 1, Descuento equal to
                    ' Precio, Monto and IVA 0, and the promotion description appended to its
                    ' modifiers. Monto 0 is what counts it as free above. With an idComanda of 0
                    ' the SELECT finds nothing, and no row is added.
                    cmd1.CommandText = "INSERT INTO Comandas(IdMesa, NumComanda, IdProducto, Cantidad, Precio, Descuento, " & _
                                        "Monto, IVA, IdEmpleado, QueHizo, AQueHora, Modificadores, Tiempo, CodigosModificadores, Persona, Enviada, " & _
                                        "Servida, IEPS, EsPaquete, IdComandaPaquete) " & _
                                    "SELECT IdMesa, NumComanda, IdProducto, " & 1 & ", Precio, " & _
                                    "Precio, 0, 0, IdEmpleado , " & _
                                    "QueHizo, GETDATE(), " & _
                                    "Modificadores + @Descripcion, Tiempo, CodigosModificadores, " & _
                                    "Persona, Enviada, Servida, 0, 0, 0 FROM Comandas " & _
                                    "WHERE IdComanda = " & idComanda
                    cmd1.ExecuteNonQuery()
                Catch ex As Exception
                    regreso &= "Error en nxm al agregar" & vbCrLf & ex.Message
                    LogErrores.EscribeError(regreso, "O")
                End Try
            Next
        Else
            ' Agregar is negative here: each of the -Agregar passes deletes one free row (the
            ' newest) of this table and window.
            For y As Integer = 1 To 0 - Agregar
                Try
                    cmd1.CommandText = "DELETE Comandas WHERE IdComanda = (SELECT MAX(IdComanda) FROM Comandas WHERE " & TipoProductoGratis & ")"
                    cmd1.ExecuteNonQuery()
                Catch ex As Exception
                    regreso &= "Error en nxm al quitar" & vbCrLf & ex.Message
                    LogErrores.EscribeError(regreso, "O")
                End Try
            Next
        End If

        If conn1.State = ConnectionState.Open Then
            conn1.Close()
        End If

        ' Returns the accumulated error text, empty on success; MeteProducto appends it to its own
        ' message.
        Return regreso
    End Function

End Class
End Namespace
