Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Net.Mail

Namespace BLL
''' <summary>
''' General services: this machine's caja, the catalogues of cajas and motivos, the printers of a
''' station, the names of delivery and takeaway tables, the cheque by e-mail and the dashboard, plus
''' helpers for Mesas, Comandas and Clientes. It keeps no connection of its own, so New is cheap;
''' every Mesas and Comandas creates one as a field.
''' </summary>
Public Class Generales

    Public Structure Caja
        Public IdCaja As Integer
        Public Descripcion As String
        Public ImpresoraCheques As String
        Public IdPrecioEspecial As Integer
    End Structure

    Public Structure SMotivos
        Public IdMotivo As Integer
        Public Motivo As String
    End Structure

    Public Structure ImpresorasPorEstacion
        Public IdImpresora As Integer
        Public IdEstacion As Integer
        Public NombreEnEstacion As String
        Public ImprimeComandaMaestra As String
        Public Copias As Integer
    End Structure

    ''' <summary>
    ''' The caja of this machine: the Cajas row whose Descripcion is the computer name, the same rule
    ''' as the fallback of Mesas.TraeCaja. When no row matches, or the read fails, IdCaja is 0 and
    ''' the fact is logged; no other caja stands in for it.
    ''' </summary>
    Public Function EstaAutorizadaLaCaja() As Caja
        Dim LaCaja As New Caja
        LaCaja.IdCaja = 0
        LaCaja.Descripcion = ""
        LaCaja.ImpresoraCheques = ""
        LaCaja.IdPrecioEspecial = 0

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing
        cmd.Connection = conn
        cmd.CommandText = "SELECT IdCaja, Descripcion, ImpresoraCheques, IdPrecioEspecial FROM Cajas WHERE Descripcion = @Descripcion"
        cmd.Parameters.AddWithValue("@Descripcion", My.Computer.Name)
        Try
            conn.Open()
            r = cmd.ExecuteReader
            If r.Read Then
                LaCaja = LeeCaja(r)
            Else
                LogErrores.EscribeError("Error EstaAutorizadaLaCaja: no hay Caja con Descripcion = " & My.Computer.Name, "O")
            End If
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error EstaAutorizadaLaCaja" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return LaCaja
    End Function

    Public Function TraeCajas() As List(Of Caja)
        Dim Lista As New List(Of Caja)
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing
        cmd.Connection = conn
        cmd.CommandText = "SELECT IdCaja, Descripcion, ImpresoraCheques, IdPrecioEspecial FROM Cajas ORDER BY IdCaja"
        Try
            conn.Open()
            r = cmd.ExecuteReader
            While r.Read
                Lista.Add(LeeCaja(r))
            End While
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeCajas" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Lista
    End Function

    Private Function LeeCaja(ByVal r As SqlDataReader) As Caja
        Dim LaCaja As New Caja
        LaCaja.IdCaja = r.Item("IdCaja")
        LaCaja.Descripcion = ""
        If Not IsDBNull(r.Item("Descripcion")) Then LaCaja.Descripcion = r.Item("Descripcion")
        LaCaja.ImpresoraCheques = ""
        If Not IsDBNull(r.Item("ImpresoraCheques")) Then LaCaja.ImpresoraCheques = r.Item("ImpresoraCheques")
        LaCaja.IdPrecioEspecial = 0
        If Not IsDBNull(r.Item("IdPrecioEspecial")) Then LaCaja.IdPrecioEspecial = r.Item("IdPrecioEspecial")
        Return LaCaja
    End Function

    Public Function TraeMotivos() As List(Of SMotivos)
        Dim Lista As New List(Of SMotivos)
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing
        cmd.Connection = conn
        cmd.CommandText = "SELECT IdMotivo, Motivo FROM Motivos ORDER BY IdMotivo"
        Try
            conn.Open()
            r = cmd.ExecuteReader
            While r.Read
                Dim ElMotivo As New SMotivos
                ElMotivo.IdMotivo = r.Item("IdMotivo")
                ElMotivo.Motivo = ""
                If Not IsDBNull(r.Item("Motivo")) Then ElMotivo.Motivo = r.Item("Motivo")
                Lista.Add(ElMotivo)
            End While
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeMotivos" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Lista
    End Function

    Public Function TraeImpresorasDeUnaEstacion(ByVal IdEstacion As Integer) As List(Of ImpresorasPorEstacion)
        Dim Lista As New List(Of ImpresorasPorEstacion)
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing
        cmd.Connection = conn
        cmd.CommandText = "SELECT IdImpresora, IdEstacion, NombreEnEstacion, ImprimeComandaMaestra, Copias FROM ImpresorasPorEstacion WHERE IdEstacion = @IdEstacion ORDER BY IdImpresora"
        cmd.Parameters.AddWithValue("@IdEstacion", IdEstacion)
        Try
            conn.Open()
            r = cmd.ExecuteReader
            While r.Read
                Dim LaImpresora As New ImpresorasPorEstacion
                LaImpresora.IdImpresora = r.Item("IdImpresora")
                LaImpresora.IdEstacion = r.Item("IdEstacion")
                LaImpresora.NombreEnEstacion = ""
                If Not IsDBNull(r.Item("NombreEnEstacion")) Then LaImpresora.NombreEnEstacion = r.Item("NombreEnEstacion")
                LaImpresora.ImprimeComandaMaestra = ""
                If Not IsDBNull(r.Item("ImprimeComandaMaestra")) Then LaImpresora.ImprimeComandaMaestra = r.Item("ImprimeComandaMaestra")
                LaImpresora.Copias = 0
                If Not IsDBNull(r.Item("Copias")) Then LaImpresora.Copias = r.Item("Copias")
                Lista.Add(LaImpresora)
            End While
            r.Close()
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeImpresorasDeUnaEstacion" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Lista
    End Function

    ''' <summary>
    ''' Updates the printer's row for the station, or adds it when the station doesn't have that
    ''' printer yet. Returns "" on success or the error text.
    ''' </summary>
    Public Function ActualizaImpresoraDeUnaEstacion(ByVal IdImpresora As Integer, ByVal IdEstacion As Integer, ByVal NombreImpresora As String, ByVal ImprimeComandaMaestra As String, ByVal Copias As Integer) As String
        Dim Resultado As String = ""
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        cmd.Connection = conn
        cmd.Parameters.AddWithValue("@IdImpresora", IdImpresora)
        cmd.Parameters.AddWithValue("@IdEstacion", IdEstacion)
        cmd.Parameters.AddWithValue("@NombreEnEstacion", If(NombreImpresora, ""))
        cmd.Parameters.AddWithValue("@ImprimeComandaMaestra", If(ImprimeComandaMaestra, ""))
        cmd.Parameters.AddWithValue("@Copias", Copias)
        cmd.CommandText = "UPDATE ImpresorasPorEstacion SET NombreEnEstacion = @NombreEnEstacion, ImprimeComandaMaestra = @ImprimeComandaMaestra, Copias = @Copias WHERE IdImpresora = @IdImpresora AND IdEstacion = @IdEstacion"
        Try
            conn.Open()
            If cmd.ExecuteNonQuery() = 0 Then
                cmd.CommandText = "INSERT ImpresorasPorEstacion(IdImpresora, IdEstacion, NombreEnEstacion, ImprimeComandaMaestra, Copias) VALUES(@IdImpresora, @IdEstacion, @NombreEnEstacion, @ImprimeComandaMaestra, @Copias)"
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Resultado = "Error al actualizar la Impresora " & IdImpresora & " de la Estación " & IdEstacion & vbCrLf & ex.Message
            LogErrores.EscribeError(Resultado, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Next free name for a delivery (7) or takeaway (12) table, counted like NuevaMesaAC counts
    ''' "AC" tables: Numeros row TipoDeMesa is the counter, and the name is "DOM" or "LLE" followed by
    ''' it. A name still in use by a table at status 0 or 1 is skipped. Returns "" when the counter
    ''' can't be read.
    ''' </summary>
    Public Function SiguienteMesaADomicilioOParaLlevar(ByVal TipoDeMesa As Integer) As String
        Dim Mesa As String = ""
        Dim Prefijo As String = If(TipoDeMesa = 7, "DOM", "LLE")
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim cmdMesa As New SqlCommand
        cmd.Connection = conn
        cmd.CommandText = "UPDATE Numeros SET Valor = CASE WHEN Valor IS NULL THEN 1 ELSE Valor + 1 END WHERE IdNumero = @IdNumero; SELECT Valor FROM Numeros WHERE IdNumero = @IdNumero"
        cmd.Parameters.AddWithValue("@IdNumero", TipoDeMesa)
        cmdMesa.Connection = conn
        cmdMesa.CommandText = "SELECT COUNT(*) FROM Mesas WHERE Mesa = @Mesa AND StatusMesa IN (0,1)"
        cmdMesa.Parameters.Add("@Mesa", SqlDbType.VarChar, 500)
        Try
            conn.Open()
            Do
                Dim Numero As Object = cmd.ExecuteScalar
                If Numero Is Nothing OrElse IsDBNull(Numero) Then
                    Mesa = ""
                    LogErrores.EscribeError("Error SiguienteMesaADomicilioOParaLlevar: no existe el contador IdNumero = " & TipoDeMesa & " en Numeros", "O")
                    Exit Do
                End If
                Mesa = Prefijo & CInt(Numero)
                cmdMesa.Parameters("@Mesa").Value = Mesa
            Loop While cmdMesa.ExecuteScalar <> 0
        Catch ex As Exception
            Mesa = ""
            LogErrores.EscribeError("Error SiguienteMesaADomicilioOParaLlevar" & vbCrLf & ex.Message, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Mesa
    End Function

    ''' <summary>
    ''' Sends the table's cheque, as Mesas.ChequeEnHTML renders it, as an HTML e-mail to every address
    ''' in ListaDeMails (separated by ";", "," or spaces). Server and sender come from the
    ''' system.net/mailSettings of Web.config. Returns "" on success or the error text.
    ''' </summary>
    Public Function EnviaChequePorMail(ByVal ListaDeMails As String, ByVal IdMesa As Integer) As String
        Dim Resultado As String = ""
        Dim Direcciones As String() = If(ListaDeMails, "").Split(New Char() {";"c, ","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
        If Direcciones.Length = 0 Then
            Return "No hay correos a quién enviar el cheque !!!"
        End If

        Dim LaMesa As New Mesas
        Dim DatosMesa As Mesas.SMesa = LaMesa.LeeUnaMesa(IdMesa)
        If DatosMesa.IdMesa = 0 Then
            Return "No existe la Mesa " & IdMesa & " !!!"
        End If
        Dim Cheque As String = LaMesa.ChequeEnHTML(IdMesa, False)
        If Cheque.StartsWith("Error") Then
            Return Cheque
        End If

        Try
            Using Correo As New MailMessage()
                For Each Direccion As String In Direcciones
                    Correo.To.Add(Direccion)
                Next
                Correo.Subject = "Cheque " & DatosMesa.NumCheque & " Mesa " & DatosMesa.Mesa
                Correo.Body = Cheque
                Correo.IsBodyHtml = True
                Using Servidor As New SmtpClient()
                    Servidor.Send(Correo)
                End Using
            End Using
        Catch ex As Exception
            Resultado = "Error al enviar el cheque por correo !!!" & vbCrLf & ex.Message
            LogErrores.EscribeError(Resultado, "O")
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Dashboard of the business day (parameter 6), for one waiter or, with IdEmpleado 0, for all.
    ''' Tables at status 0, 1 and 2 count as sales; status 3 and 4 tables that had a cheque number
    ''' count as cancelled folios. Amounts come from Mesas.Total, which already has the discounts
    ''' taken off; the month's net sale is Total less IVA of the paid tables. Times are in minutes,
    ''' the occupancy and the comparison with the same day of last week are percentages.
    ''' </summary>
    Public Function Tablero(ByVal IdEmpleado As Integer) As DatosTablero
        Dim Datos As New DatosTablero
        Datos.MensajeDeError = ""
        Datos.HastaQueHora = Now

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        Dim r As SqlDataReader = Nothing
        cmd.Connection = conn
        Try
            conn.Open()
            cmd.CommandText = "SELECT Valor FROM Parametros WHERE IdParametro = 6"
            Dim FechaDia As String = cmd.ExecuteScalar
            Datos.FechaDelDia = New Date(FechaDia.Substring(6, 4), FechaDia.Substring(3, 2), FechaDia.Substring(0, 2))
            Datos.UltimoMovimiento = Datos.FechaDelDia

            Dim Filtro As String = ""
            If IdEmpleado <> 0 Then Filtro = " AND M.IdEmpleado = @IdEmpleado"
            cmd.Parameters.AddWithValue("@IdEmpleado", IdEmpleado)
            cmd.Parameters.AddWithValue("@Fecha", Datos.FechaDelDia)
            cmd.Parameters.AddWithValue("@FechaSemanaPasada", Datos.FechaDelDia.AddDays(-7))
            cmd.Parameters.AddWithValue("@InicioMes", New Date(Datos.FechaDelDia.Year, Datos.FechaDelDia.Month, 1))

            Dim MesasPagadas As Integer = 0
            Dim MesasConHoraPago As Integer = 0
            Dim MinutosAtencion As Double = 0
            cmd.CommandText = "SELECT StatusMesa, NumCheque, Personas, Total, Descuento, FechaHora, HoraPago FROM Mesas M WHERE M.FechaDelDia = @Fecha" & Filtro
            r = cmd.ExecuteReader
            While r.Read
                Dim Status As Integer = r.Item("StatusMesa")
                Dim Total As Double = 0
                If Not IsDBNull(r.Item("Total")) Then Total = r.Item("Total")
                If Status = 0 Or Status = 1 Or Status = 2 Then
                    Datos.VentaTotal += Total
                    If Not IsDBNull(r.Item("Descuento")) Then Datos.Descuentos += r.Item("Descuento")
                End If
                If Status = 0 Or Status = 1 Then
                    Datos.PersonasEnMesas += r.Item("Personas")
                    Datos.MesasSinPagar += 1
                    Datos.PorCobrar += Total
                ElseIf Status = 2 Then
                    Datos.PersonasAtendidas += r.Item("Personas")
                    Datos.VentaPagada += Total
                    MesasPagadas += 1
                    If Not IsDBNull(r.Item("HoraPago")) Then
                        MinutosAtencion += DateDiff(DateInterval.Minute, r.Item("FechaHora"), r.Item("HoraPago"))
                        MesasConHoraPago += 1
                    End If
                ElseIf (Status = 3 Or Status = 4) And r.Item("NumCheque") <> 0 Then
                    Datos.FoliosCancelados += 1
                End If
            End While
            r.Close()

            If MesasPagadas > 0 Then Datos.ChequePromedio = Math.Round(Datos.VentaPagada / MesasPagadas, 2)
            If Datos.PersonasAtendidas > 0 Then Datos.PromedioPorPersona = Math.Round(Datos.VentaPagada / Datos.PersonasAtendidas, 2)
            If MesasConHoraPago > 0 Then Datos.PromedioAtencion = Math.Round(MinutosAtencion / MesasConHoraPago, 2)

            cmd.CommandText = "SELECT SUM(Total) FROM Mesas M WHERE M.FechaDelDia = @FechaSemanaPasada AND M.StatusMesa = 2" & Filtro
            Dim SemanaPasada As Object = cmd.ExecuteScalar
            If Not IsDBNull(SemanaPasada) AndAlso SemanaPasada <> 0 Then
                Datos.VentaPagadaVsSemanaPasada = Math.Round((Datos.VentaPagada - SemanaPasada) * 100 / SemanaPasada, 2)
            End If

            cmd.CommandText = "SELECT MAX(C.AQueHora) FROM Comandas C INNER JOIN Mesas M ON C.IdMesa = M.IdMesa WHERE M.FechaDelDia = @Fecha" & Filtro
            Dim Ultimo As Object = cmd.ExecuteScalar
            If Not IsDBNull(Ultimo) Then Datos.UltimoMovimiento = Ultimo

            cmd.CommandText = "SELECT COUNT(*) FROM CancelacionComandas CC INNER JOIN Mesas M ON CC.IdMesa = M.IdMesa WHERE M.FechaDelDia = @Fecha AND CC.QueHizo IN (4,6)" & Filtro
            Datos.ProductosEliminados = cmd.ExecuteScalar

            cmd.CommandText = "SELECT COUNT(*) FROM EstacionesMesas"
            Dim MesasDefinidas As Integer = cmd.ExecuteScalar
            If MesasDefinidas > 0 Then Datos.OcupacionActual = Math.Round(Datos.MesasSinPagar * 100 / MesasDefinidas, 2)

            cmd.CommandText = "SELECT SUM(CASE WHEN IVA IS NULL THEN Total ELSE Total - IVA END) FROM Mesas M WHERE M.FechaDelDia >= @InicioMes AND M.FechaDelDia <= @Fecha AND M.StatusMesa = 2" & Filtro
            Dim VentaMes As Object = cmd.ExecuteScalar
            If Not IsDBNull(VentaMes) Then Datos.VentaNetaDelMes = VentaMes
        Catch ex As Exception
            Datos.MensajeDeError = "Error al leer el Tablero !!!" & vbCrLf & ex.Message
            LogErrores.EscribeError(Datos.MensajeDeError, "O")
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Datos
    End Function

    ''' <summary>
    ''' Drops the characters that XML 1.0 can't carry (control characters other than tab, CR and
    ''' LF, lone surrogates, U+FFFE and U+FFFF), which would break the SOAP response.
    ''' </summary>
    Public Function QuitarCharInvalidos(ByVal Texto As Object) As String
        Dim Cadena As String = CStr(Texto)
        If Cadena Is Nothing Then Return ""
        Dim Limpia As New System.Text.StringBuilder(Cadena.Length)
        Dim i As Integer = 0
        While i < Cadena.Length
            If System.Xml.XmlConvert.IsXmlChar(Cadena(i)) Then
                Limpia.Append(Cadena(i))
            ElseIf i + 1 < Cadena.Length AndAlso System.Xml.XmlConvert.IsXmlSurrogatePair(Cadena(i + 1), Cadena(i)) Then
                Limpia.Append(Cadena, i, 2)
                i += 1
            End If
            i += 1
        End While
        Return Limpia.ToString
    End Function

    ''' <summary>
    ''' Returns IdMesa when work can go on on that table, -1 when the table is closed (or paid) and
    ''' already has a payment, and 0 for IdMesa 0. A closed table (status 1) without payments has its
    ''' cheque cancelled: it goes to status 3, keeping its NumCheque, and a copy at status 0 with
    ''' NumCheque 0 takes over its comandas; the id of that copy is returned. Reservado is 0 at every
    ''' call site and is not used.
    ''' </summary>
    Public Function ChecaSiHayQueCancelarCheque(ByVal IdMesa As Integer, ByVal Reservado As Integer) As Integer
        If IdMesa = 0 Then Return 0

        Dim Resultado As Integer = IdMesa
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
        Dim cmd As New SqlCommand
        cmd.Connection = conn
        cmd.Parameters.AddWithValue("@IdMesa", IdMesa)
        Dim Cancelado As Boolean = False
        Try
            conn.Open()
            cmd.CommandText = "SELECT StatusMesa FROM Mesas WHERE IdMesa = @IdMesa"
            Dim Status As Object = cmd.ExecuteScalar
            If Status Is Nothing OrElse IsDBNull(Status) OrElse Status = 0 Then Return IdMesa

            cmd.CommandText = "SELECT COUNT(*) FROM Pagos WHERE IdMesa = @IdMesa"
            If cmd.ExecuteScalar <> 0 Then Return -1
            If Status <> 1 Then Return IdMesa

            ' Only the request that moves the table from 1 to 3 makes the copy.
            cmd.CommandText = "UPDATE Mesas SET StatusMesa = 3 WHERE IdMesa = @IdMesa AND StatusMesa = 1"
            If cmd.ExecuteNonQuery() = 0 Then Return IdMesa
            Cancelado = True

            cmd.CommandText = "DECLARE @NuevoId int; " &
                              "INSERT Mesas(NumCheque, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, StatusMesa, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, CambioAMesa, QuienAutoriza, IEPS, IdPrecioEspecial) " &
                              "SELECT 0, FechaDelDia, Mesa, FechaHora, Personas, IdEmpleado, Total, Descuento, IVA, Propina, 0, NumFactura, VieneDel, IdCaja, IdCajero, IdDescuento, IdCliente, '', QuienAutoriza, IEPS, IdPrecioEspecial FROM Mesas WHERE IdMesa = @IdMesa; " &
                              "SELECT @NuevoId = SCOPE_IDENTITY(); " &
                              "UPDATE Comandas SET IdMesa = @NuevoId WHERE IdMesa = @IdMesa; " &
                              "SELECT @NuevoId"
            Resultado = cmd.ExecuteScalar
        Catch ex As Exception
            LogErrores.EscribeError("Error ChecaSiHayQueCancelarCheque" & vbCrLf & ex.Message, "O")
            Resultado = IdMesa
            If Cancelado Then
                ' The copy failed, so the table goes back to closed and the change is refused.
                Resultado = -1
                Try
                    cmd.CommandText = "UPDATE Mesas SET StatusMesa = 1 WHERE IdMesa = @IdMesa AND StatusMesa = 3"
                    cmd.ExecuteNonQuery()
                Catch ex2 As Exception
                    LogErrores.EscribeError("Error ChecaSiHayQueCancelarCheque" & vbCrLf & ex2.Message, "O")
                End Try
            End If
        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Deletes the ImpresorasPorEstacion and EstacionesMesas rows whose station no longer exists
    ''' (ActualizaEstacion leaves such printer rows behind a deleted station). Never throws.
    ''' </summary>
    Public Sub BorraImpresorayMesasDeEstacionHuerfanas()
        Dim conn As SqlConnection = Nothing
        Try
            conn = New SqlConnection(ConfigurationManager.ConnectionStrings("CyravanConnectionString").ConnectionString)
            Dim cmd As New SqlCommand
            cmd.Connection = conn
            cmd.CommandText = "DELETE ImpresorasPorEstacion WHERE IdEstacion IN (SELECT IxE.IdEstacion FROM ImpresorasPorEstacion IxE LEFT JOIN Estaciones E ON IxE.IdEstacion = E.IdEstacion WHERE E.IdEstacion IS NULL); " &
                              "DELETE EstacionesMesas WHERE IdEstacion IN (SELECT EM.IdEstacion FROM EstacionesMesas EM LEFT JOIN Estaciones E ON EM.IdEstacion = E.IdEstacion WHERE E.IdEstacion IS NULL)"
            conn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            LogErrores.EscribeError("Error BorraImpresorayMesasDeEstacionHuerfanas" & vbCrLf & ex.Message, "O")
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Numeros 3 (IdCliente) and 4 (IdUnidad), read by LogErrores; on failure the values stay as
    ''' they were.
    ''' </summary>
    Public Sub LeeClienteyUnidad(ByRef IdCliente As Integer, ByRef IdUnidad As Integer)
        LogErrores.LeeClienteyUnidad(IdCliente, IdUnidad)
    End Sub

    ''' <summary>
    ''' The QR code of Texto as a base64 PNG (QRCoder, error correction M, 5 pixels per module).
    ''' </summary>
    Public Function CreateQr(ByVal Texto As String) As String
        Dim Generador As New QRCoder.QRCodeGenerator()
        Dim Datos As QRCoder.QRCodeData = Generador.CreateQrCode(Texto, QRCoder.QRCodeGenerator.ECCLevel.M)
        Dim Codigo As New QRCoder.QRCode(Datos)
        Using Imagen As Drawing.Bitmap = Codigo.GetGraphic(5), Flujo As New IO.MemoryStream()
            Imagen.Save(Flujo, Drawing.Imaging.ImageFormat.Png)
            Return Convert.ToBase64String(Flujo.ToArray)
        End Using
    End Function

    ''' <summary>
    ''' The keys and values of the Web.config section named Seccion, declared as a
    ''' System.Configuration.NameValueSectionHandler (for "MercadoPago": add key="Sponsor_id").
    ''' A missing section gives an empty dictionary.
    ''' </summary>
    Public Function TraeParametrosGenerales(ByVal Seccion As String) As Dictionary(Of String, String)
        Dim Lista As New Dictionary(Of String, String)
        Try
            Dim LaSeccion As Specialized.NameValueCollection = TryCast(ConfigurationManager.GetSection(Seccion), Specialized.NameValueCollection)
            If LaSeccion IsNot Nothing Then
                For Each Clave As String In LaSeccion.AllKeys
                    Lista(Clave) = LaSeccion(Clave)
                Next
            End If
        Catch ex As Exception
            LogErrores.EscribeError("Error TraeParametrosGenerales " & Seccion & vbCrLf & ex.Message, "O")
        End Try
        Return Lista
    End Function
End Class
End Namespace
