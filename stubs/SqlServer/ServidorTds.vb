' Stand-in for SQL Server (not the real product): the TDS 7.4 listener that Mono's System.Data.SqlClient talks to.
' It hands each SQL batch or sp_executesql call to an ISesionSql (IMotorSql) and sends its results back as TDS tokens.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Threading

Public Class ServidorTds
    Private ReadOnly motor As IMotorSql
    Private ReadOnly puerto As Integer
    Private escucha As TcpListener

    Public Sub New(motor As IMotorSql, puerto As Integer)
        Me.motor = motor
        Me.puerto = puerto
    End Sub

    ''' <summary>Binds 127.0.0.1:puerto and accepts connections on a background thread, one thread per connection.</summary>
    Public Sub Inicia()
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        escucha = New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Dim hilo As New Thread(AddressOf Acepta) With {.IsBackground = True, .Name = "TDS"}
        hilo.Start()
    End Sub

    Private Sub Acepta()
        Do
            Dim cliente = escucha.AcceptTcpClient()
            Dim conexion As New ConexionTds(motor, cliente)
            Dim hilo As New Thread(AddressOf conexion.Atiende) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Sub
End Class

''' <summary>One client connection: reads TDS messages, answers them.</summary>
Friend Class ConexionTds
    ' Packet types
    Private Const PAQ_LOTE As Byte = &H1
    Private Const PAQ_RPC As Byte = &H3
    Private Const PAQ_RESPUESTA As Byte = &H4
    Private Const PAQ_ATENCION As Byte = &H6
    Private Const PAQ_LOGIN7 As Byte = &H10
    Private Const PAQ_PRELOGIN As Byte = &H12
    ' Tokens
    Private Const TOK_COLMETADATA As Byte = &H81
    Private Const TOK_ROW As Byte = &HD1
    Private Const TOK_DONE As Byte = &HFD
    Private Const TOK_DONEPROC As Byte = &HFE
    Private Const TOK_DONEINPROC As Byte = &HFF
    Private Const TOK_ERROR As Byte = &HAA
    Private Const TOK_ENVCHANGE As Byte = &HE3
    Private Const TOK_LOGINACK As Byte = &HAD
    Private Const TOK_RETURNSTATUS As Byte = &H79
    ' DONE status bits
    Private Const DONE_MORE As Short = &H1
    Private Const DONE_ERROR As Short = &H2
    Private Const DONE_COUNT As Short = &H10
    Private Const DONE_ATTN As Short = &H20
    Private Const CMD_SELECT As Short = &HC1

    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, sort id 52 (code page 1252).</summary>
    Private Shared ReadOnly Colacion As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly NombreServidor As String = Environment.MachineName
    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)

    Private ReadOnly motor As IMotorSql
    Private ReadOnly cliente As TcpClient
    Private flujo As NetworkStream
    Private tamañoPaquete As Integer = 4096
    Private sesion As ISesionSql
    Private ReadOnly respuesta As New MemoryStream()
    Private ReadOnly esc As New BinaryWriter(respuesta, Encoding.Unicode)

    Public Sub New(motor As IMotorSql, cliente As TcpClient)
        Me.motor = motor
        Me.cliente = cliente
    End Sub

    Public Sub Atiende()
        Try
            cliente.NoDelay = True
            flujo = cliente.GetStream()
            Do
                Dim tipo As Byte
                Dim datos = LeeMensaje(tipo)
                If datos Is Nothing Then Exit Do
                Select Case tipo
                    Case PAQ_PRELOGIN : Prelogin()
                    Case PAQ_LOGIN7 : If Not Login(datos) Then Exit Do
                    Case PAQ_LOTE : Lote(datos)
                    Case PAQ_RPC : Rpc(datos)
                    Case PAQ_ATENCION : Atencion()
                    ' Any other packet type, such as a transaction manager request, ends the
                    ' connection in this stub, where SQL Server answers it.
                    Case Else : Throw New InvalidDataException("TDS packet type 0x" & tipo.ToString("X2") & " is not supported")
                End Select
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer stand-in: connection error: " & ex.ToString())
        Finally
            Try
                If sesion IsNot Nothing Then sesion.Dispose()
            Catch ex As Exception
                Console.Error.WriteLine("SqlServer stand-in: closing session: " & ex.Message)
            End Try
            cliente.Close()
        End Try
    End Sub

#Region "Packets"

    ''' <summary>Reads one client message (all its packets up to EOM); Nothing when the client closed the connection.</summary>
    Private Function LeeMensaje(ByRef tipo As Byte) As Byte()
        Dim cuerpo As New MemoryStream()
        Dim primero = True
        Do
            Dim cabecera(7) As Byte
            If Not LeeExacto(cabecera, 8, primero) Then Return Nothing
            Dim largo = cabecera(2) * 256 + cabecera(3)
            If largo < 8 Then Throw New InvalidDataException("TDS packet length " & largo)
            If primero Then tipo = cabecera(0)
            Dim carga(largo - 9) As Byte
            LeeExacto(carga, largo - 8, False)
            cuerpo.Write(carga, 0, carga.Length)
            primero = False
            If (cabecera(1) And &H1) <> 0 Then Return cuerpo.ToArray()
        Loop
    End Function

    Private Function LeeExacto(buffer As Byte(), cuantos As Integer, puedeTerminar As Boolean) As Boolean
        Dim leidos = 0
        Do While leidos < cuantos
            Dim n As Integer
            Try
                n = flujo.Read(buffer, leidos, cuantos - leidos)
            Catch ex As IOException When puedeTerminar AndAlso leidos = 0
                Return False
            End Try
            If n = 0 Then
                If puedeTerminar AndAlso leidos = 0 Then Return False
                Throw New EndOfStreamException("The client closed the connection in the middle of a packet")
            End If
            leidos += n
        Loop
        Return True
    End Function

    ''' <summary>Sends the tokens written to respuesta as one reply message, in packets of the negotiated size.</summary>
    Private Sub Envia()
        esc.Flush()
        Dim datos = respuesta.ToArray()
        respuesta.SetLength(0)
        Dim maximo = tamañoPaquete - 8
        Dim salida As New MemoryStream()
        Dim pos = 0, numero = 1
        Do
            Dim n = Math.Min(maximo, datos.Length - pos)
            Dim ultimo = pos + n >= datos.Length
            salida.WriteByte(PAQ_RESPUESTA)
            salida.WriteByte(If(ultimo, CByte(1), CByte(0)))
            salida.WriteByte(CByte((n + 8) >> 8))
            salida.WriteByte(CByte((n + 8) And &HFF))
            salida.WriteByte(0) : salida.WriteByte(0)
            salida.WriteByte(CByte(numero And &HFF))
            salida.WriteByte(0)
            salida.Write(datos, pos, n)
            pos += n
            numero += 1
        Loop Until pos >= datos.Length
        flujo.Write(salida.GetBuffer(), 0, CInt(salida.Length))
    End Sub

#End Region

#Region "Login"

    Private Sub Prelogin()
        ' Options: VERSION, ENCRYPTION (2 = not supported), INSTOPT, MARS (0); offsets are big-endian.
        Dim opciones = {New Byte() {0, 15, 0, &H7, &HD0, 0, 0}, New Byte() {1, 2}, New Byte() {2, 0}, New Byte() {4, 0}}
        Dim posicion = opciones.Length * 5 + 1
        For Each o In opciones
            esc.Write(o(0))
            esc.Write(CByte(posicion >> 8)) : esc.Write(CByte(posicion And &HFF))
            esc.Write(CByte(0)) : esc.Write(CByte(o.Length - 1))
            posicion += o.Length - 1
        Next
        esc.Write(CByte(&HFF))
        For Each o In opciones
            esc.Write(o, 1, o.Length - 1)
        Next
        Envia()
    End Sub

    ''' <summary>LOGIN7: any SQL login is accepted; opens the engine session on the database it names.</summary>
    Private Function Login(datos As Byte()) As Boolean
        ' The user name and password in LOGIN7 are never read, so in this stub every login
        ' succeeds as long as the database opens, unlike SQL Server, which authenticates the login
        ' first.
        Dim pedido = BitConverter.ToInt32(datos, 8)
        If pedido >= 512 AndAlso pedido <= 32767 Then tamañoPaquete = pedido
        Dim baseDeDatos = Encoding.Unicode.GetString(datos, BitConverter.ToUInt16(datos, 68), BitConverter.ToUInt16(datos, 70) * 2)
        Try
            sesion = motor.AbreSesion(baseDeDatos)
        Catch ex As ErrorSql
            EscribeError(ex.Numero, ex.Severidad, ex.Message)
            EscribeDone(TOK_DONE, DONE_ERROR, 0, 0)
            Envia()
            Return False
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer stand-in: opening database " & baseDeDatos & ": " & ex.ToString())
            EscribeError(4060, 11, "Cannot open database """ & baseDeDatos & """ requested by the login. The login failed. " & ex.Message)
            EscribeDone(TOK_DONE, DONE_ERROR, 0, 0)
            Envia()
            Return False
        End Try
        EscribeCambioEntorno(1, TextoB(sesion.BaseDeDatos), TextoB("master"))
        EscribeCambioEntorno(7, BytesB(Colacion), BytesB({}))
        EscribeCambioEntorno(2, TextoB("us_english"), TextoB(""))
        ' LOGINACK: interface 1 (SQL), TDS 7.4 (big-endian), program name, version 15.0.2000
        Dim programa = "Microsoft SQL Server"
        esc.Write(TOK_LOGINACK)
        esc.Write(CUShort(1 + 4 + 1 + programa.Length * 2 + 4))
        esc.Write(CByte(1))
        esc.Write(New Byte() {&H74, 0, 0, &H4})
        EscribeTextoB(programa)
        esc.Write(New Byte() {15, 0, &H7, &HD0})
        EscribeCambioEntorno(4, TextoB(tamañoPaquete.ToString(CultureInfo.InvariantCulture)), TextoB("4096"))
        EscribeDone(TOK_DONE, 0, 0, 0)
        Envia()
        Return True
    End Function

#End Region

#Region "Requests"

    ''' <summary>Skips ALL_HEADERS (its first DWORD is its total length).</summary>
    Private Shared Function SaltaCabeceras(datos As Byte()) As Integer
        If datos.Length < 4 Then Return 0
        Return BitConverter.ToInt32(datos, 0)
    End Function

    Private Sub Lote(datos As Byte())
        Dim inicio = SaltaCabeceras(datos)
        Dim sql = Encoding.Unicode.GetString(datos, inicio, datos.Length - inicio)
        Ejecuta(sql, New List(Of ParametroSql)(), False, True)
        Envia()
    End Sub

    Private Class LlamadaRpc
        Public Nombre As String
        Public IdProcedimiento As Integer = -1
        Public Parametros As New List(Of ParametroSql)
    End Class

    Private Sub Rpc(datos As Byte())
        Dim l As New LectorTds(datos, SaltaCabeceras(datos))
        Dim llamadas As New List(Of LlamadaRpc)
        Do
            Dim llamada As New LlamadaRpc
            Dim largoNombre = l.U16()
            If largoNombre = &HFFFF Then
                llamada.IdProcedimiento = l.U16()
            Else
                llamada.Nombre = l.Texto(largoNombre)
            End If
            l.U16() ' option flags
            Do While Not l.Fin AndAlso l.Mira() <> &H80 AndAlso l.Mira() <> &HFF
                llamada.Parametros.Add(LeeParametro(l))
            Loop
            llamadas.Add(llamada)
            If l.Fin Then Exit Do
            l.Byte1() ' batch separator between RPCs
        Loop Until l.Fin
        For i = 0 To llamadas.Count - 1
            Dim llamada = llamadas(i)
            Dim ultimo = i = llamadas.Count - 1
            Dim nombre = If(llamada.Nombre, "").ToLowerInvariant()
            ' Only sp_executesql, by procedure id 10 or by name, is run here. Every other
            ' procedure call, including the other system procedure ids, gets error 2812 in this
            ' stub, whereas SQL Server runs them.
            If llamada.IdProcedimiento = 10 OrElse nombre = "sp_executesql" OrElse nombre.EndsWith(".sp_executesql") Then
                If llamada.Parametros.Count = 0 Then
                    EscribeError(201, 16, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
                    EscribeDone(TOK_DONEPROC, If(ultimo, DONE_ERROR, DONE_ERROR Or DONE_MORE), 0, 0)
                    Continue For
                End If
                Dim sql = CStr(llamada.Parametros(0).Valor)
                Dim valores = llamada.Parametros.Skip(2).ToList()
                Ejecuta(sql, valores, True, ultimo)
            Else
                Dim mostrado = If(llamada.Nombre, "#" & llamada.IdProcedimiento)
                EscribeError(2812, 16, "Could not find stored procedure '" & mostrado & "'.")
                EscribeDone(TOK_DONEPROC, If(ultimo, DONE_ERROR, DONE_ERROR Or DONE_MORE), 0, 0)
            End If
        Next
        Envia()
    End Sub

    ''' <summary>Runs sql on the session and writes its results: DONE per statement for a batch,
    ''' DONEINPROC per statement + RETURNSTATUS + DONEPROC for an RPC.</summary>
    Private Sub Ejecuta(sql As String, parametros As List(Of ParametroSql), enRpc As Boolean, ultimo As Boolean)
        Dim final = If(enRpc, TOK_DONEPROC, TOK_DONE)
        Dim masFinal = If(ultimo, CShort(0), DONE_MORE)
        esc.Flush()
        Dim marca = respuesta.Length
        Try
            Dim resultados = sesion.Ejecuta(sql, parametros)
            If enRpc Then
                EscribeResultados(resultados, TOK_DONEINPROC, True)
                esc.Write(TOK_RETURNSTATUS)
                esc.Write(0)
                EscribeDone(TOK_DONEPROC, masFinal, 0, 0)
            ElseIf resultados.Count = 0 Then
                EscribeDone(TOK_DONE, masFinal, 0, 0)
            Else
                EscribeResultados(resultados, TOK_DONE, Not ultimo)
            End If
        Catch ex As ErrorSql
            Try
                EscribeResultados(ex.Resultados, If(enRpc, TOK_DONEINPROC, TOK_DONE), True)
            Catch ex2 As Exception
                esc.Flush()
                respuesta.SetLength(marca)
                Console.Error.WriteLine("SqlServer stand-in: writing results: " & ex2.ToString())
            End Try
            EscribeError(ex.Numero, ex.Severidad, ex.Message)
            EscribeDone(final, DONE_ERROR Or masFinal, 0, 0)
        Catch ex As Exception
            esc.Flush()
            respuesta.SetLength(marca)
            Console.Error.WriteLine("SqlServer stand-in: running " & sql & vbLf & ex.ToString())
            EscribeError(50000, 16, ex.Message)
            EscribeDone(final, DONE_ERROR Or masFinal, 0, 0)
        End Try
    End Sub

    ''' <summary>ATTENTION: the reply to the request was already sent, so acknowledge at once.</summary>
    Private Sub Atencion()
        EscribeDone(TOK_DONE, DONE_ATTN, 0, 0)
        Envia()
    End Sub

#End Region

#Region "Parameters (RPC)"

    Private Shared Function LeeParametro(l As LectorTds) As ParametroSql
        Dim p As New ParametroSql With {.Nombre = l.TextoB()}
        l.Byte1() ' status flags
        Dim tipo = l.Byte1()
        Select Case tipo
            Case &H1F ' NULLTYPE
                p.Tipo = TipoSql.NVarChar
            Case &H30 : p.Tipo = TipoSql.TinyInt : p.Valor = l.Byte1()
            Case &H32 : p.Tipo = TipoSql.Bit : p.Valor = l.Byte1() <> 0
            Case &H34 : p.Tipo = TipoSql.SmallInt : p.Valor = l.I16()
            Case &H38 : p.Tipo = TipoSql.Int : p.Valor = l.I32()
            Case &H7F : p.Tipo = TipoSql.BigInt : p.Valor = l.I64()
            Case &H3E : p.Tipo = TipoSql.Float : p.Valor = BitConverter.ToDouble(l.Bytes(8), 0)
            Case &H3C, &H7A : p.Tipo = TipoSql.Money : p.Valor = LeeMoney(l, If(tipo = &H3C, 8, 4))
            Case &H3D, &H3A : p.Tipo = TipoSql.DateTime : p.Valor = LeeDateTime(l, If(tipo = &H3D, 8, 4))
            Case &H26, &H68, &H6D, &H6E, &H6F ' INTN, BITN, FLTN, MONEYN, DATETIMN
                Dim maximo = l.Byte1()
                Dim largo = l.Byte1()
                Select Case tipo
                    Case &H26 : p.Tipo = If(maximo = 8, TipoSql.BigInt, If(maximo = 2, TipoSql.SmallInt, If(maximo = 1, TipoSql.TinyInt, TipoSql.Int)))
                    Case &H68 : p.Tipo = TipoSql.Bit
                    Case &H6D : p.Tipo = TipoSql.Float
                    Case &H6E : p.Tipo = TipoSql.Money
                    Case &H6F : p.Tipo = TipoSql.DateTime
                End Select
                If largo > 0 Then
                    Select Case tipo
                        Case &H26
                            Select Case largo
                                Case 1 : p.Valor = l.Byte1()
                                Case 2 : p.Valor = l.I16()
                                Case 4 : p.Valor = l.I32()
                                Case Else : p.Valor = l.I64()
                            End Select
                        Case &H68 : p.Valor = l.Byte1() <> 0
                        Case &H6D : p.Valor = BitConverter.ToDouble(l.Bytes(8), 0)
                        Case &H6E : p.Valor = LeeMoney(l, largo)
                        Case &H6F : p.Valor = LeeDateTime(l, largo)
                    End Select
                End If
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                p.Tipo = TipoSql.Decimal
                l.Byte1()
                l.Byte1() ' precision
                Dim escala = l.Byte1()
                Dim largo = l.Byte1()
                If largo > 0 Then p.Valor = LeeDecimal(l, largo, escala)
            Case &HA5, &HAD ' BIGVARBINARY, BIGBINARY
                p.Tipo = TipoSql.VarBinary
                Dim maximo = l.U16()
                Dim valor = If(maximo = &HFFFF, l.Plp(), l.BytesU16())
                If valor IsNot Nothing Then p.Valor = valor
            Case &HA7, &HAF ' BIGVARCHAR, BIGCHAR
                p.Tipo = TipoSql.NVarChar
                Dim maximo = l.U16()
                l.Bytes(5)
                Dim valor = If(maximo = &HFFFF, l.Plp(), l.BytesU16())
                If valor IsNot Nothing Then p.Valor = Encoding.GetEncoding(1252).GetString(valor)
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                p.Tipo = TipoSql.NVarChar
                Dim maximo = l.U16()
                l.Bytes(5)
                Dim valor = If(maximo = &HFFFF, l.Plp(), l.BytesU16())
                If valor IsNot Nothing Then p.Valor = Encoding.Unicode.GetString(valor)
            Case Else
                Throw New InvalidDataException("Parameter " & p.Nombre & ": TDS type 0x" & tipo.ToString("X2") & " is not supported")
        End Select
        If p.Valor Is Nothing Then p.Valor = DBNull.Value
        Return p
    End Function

    Private Shared Function LeeMoney(l As LectorTds, largo As Integer) As Decimal
        If largo = 4 Then Return l.I32() / 10000D
        Dim alto = CLng(l.I32())
        Dim bajo = CLng(l.U32())
        Return ((alto << 32) Or bajo) / 10000D
    End Function

    Private Shared Function LeeDateTime(l As LectorTds, largo As Integer) As DateTime
        If largo = 4 Then ' smalldatetime: days, minutes
            Dim dias = l.U16()
            Return Base1900.AddDays(dias).AddMinutes(l.U16())
        End If
        Dim d = l.I32()
        Dim tercios = CLng(l.U32()) ' 1/300 s
        Return Base1900.AddDays(d).AddMilliseconds(Math.Round(tercios * 10.0 / 3.0))
    End Function

    Private Shared Function LeeDecimal(l As LectorTds, largo As Integer, escala As Byte) As Decimal
        Dim positivo = l.Byte1() = 1
        Dim m = l.Bytes(largo - 1)
        Dim mantisa = New BigInteger(m.Concat({CByte(0)}).ToArray())
        Dim valor As Decimal
        If mantisa <= New BigInteger(Decimal.MaxValue) AndAlso escala <= 28 Then
            Dim b(11) As Byte
            Dim bytesMantisa = mantisa.ToByteArray()
            Array.Copy(bytesMantisa, b, Math.Min(12, bytesMantisa.Length))
            valor = New Decimal(BitConverter.ToInt32(b, 0), BitConverter.ToInt32(b, 4), BitConverter.ToInt32(b, 8), False, escala)
        Else
            valor = CDec(CDbl(mantisa) / Math.Pow(10, escala))
        End If
        Return If(positivo, valor, -valor)
    End Function

#End Region

#Region "Tokens"

    Private Sub EscribeDone(token As Byte, estado As Short, comando As Short, filas As Long)
        esc.Write(token)
        esc.Write(estado)
        esc.Write(comando)
        esc.Write(filas)
    End Sub

    Private Sub EscribeError(numero As Integer, clase As Byte, mensaje As String)
        Dim cuerpo As New MemoryStream()
        Dim w As New BinaryWriter(cuerpo, Encoding.Unicode)
        w.Write(numero)
        ' The state is always 1 and the line number always 1 here, where SQL Server reports the
        ' real state and the line that failed.
        w.Write(CByte(1)) ' state
        w.Write(clase)
        w.Write(CUShort(mensaje.Length))
        w.Write(Encoding.Unicode.GetBytes(mensaje))
        w.Write(TextoB(NombreServidor))
        w.Write(TextoB(""))
        w.Write(1) ' line
        w.Flush()
        esc.Write(TOK_ERROR)
        esc.Write(CUShort(cuerpo.Length))
        esc.Write(cuerpo.ToArray())
    End Sub

    ''' <summary>ENVCHANGE; nuevo and viejo already carry their length prefix.</summary>
    Private Sub EscribeCambioEntorno(tipo As Byte, nuevo As Byte(), viejo As Byte())
        esc.Write(TOK_ENVCHANGE)
        esc.Write(CUShort(1 + nuevo.Length + viejo.Length))
        esc.Write(tipo)
        esc.Write(nuevo)
        esc.Write(viejo)
    End Sub

    ''' <summary>B_VARCHAR: char count (byte) + UCS-2.</summary>
    Private Shared Function TextoB(texto As String) As Byte()
        Return {CByte(texto.Length)}.Concat(Encoding.Unicode.GetBytes(texto)).ToArray()
    End Function

    Private Sub EscribeTextoB(texto As String)
        esc.Write(TextoB(texto))
    End Sub

    ''' <summary>B_VARBYTE: byte count (byte) + bytes.</summary>
    Private Shared Function BytesB(bytes As Byte()) As Byte()
        Return {CByte(bytes.Length)}.Concat(bytes).ToArray()
    End Function

    ''' <summary>Each statement's row set (COLMETADATA + ROWs) and its DONE; DONE_MORE on all but the last unless masDespues.</summary>
    Private Sub EscribeResultados(resultados As List(Of ResultadoSql), tokenDone As Byte, masDespues As Boolean)
        For i = 0 To resultados.Count - 1
            Dim r = resultados(i)
            Dim estado As Short = If(i < resultados.Count - 1 OrElse masDespues, DONE_MORE, CShort(0))
            Dim comando As Short = 0
            If r.Columnas IsNot Nothing Then
                EscribeFilas(r)
                comando = CMD_SELECT
            End If
            If r.FilasAfectadas >= 0 Then estado = estado Or DONE_COUNT
            EscribeDone(tokenDone, estado, comando, Math.Max(r.FilasAfectadas, 0))
        Next
    End Sub

    Private Sub EscribeFilas(r As ResultadoSql)
        Dim columnas = r.Columnas
        ' Long strings / binaries go as PLP (max) columns.
        Dim largos(columnas.Count - 1) As Boolean
        For c = 0 To columnas.Count - 1
            If columnas(c).Tipo = TipoSql.NVarChar OrElse columnas(c).Tipo = TipoSql.VarBinary Then
                For Each fila In r.Filas
                    Dim v = fila(c)
                    If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                    If columnas(c).Tipo = TipoSql.NVarChar AndAlso Texto(v).Length > 4000 Then largos(c) = True : Exit For
                    If columnas(c).Tipo = TipoSql.VarBinary AndAlso CType(v, Byte()).Length > 8000 Then largos(c) = True : Exit For
                Next
            End If
        Next
        esc.Write(TOK_COLMETADATA)
        esc.Write(CUShort(columnas.Count))
        For c = 0 To columnas.Count - 1
            Dim col = columnas(c)
            esc.Write(0) ' user type
            ' Every column is reported as nullable in this stub, unlike SQL Server, which marks
            ' NOT NULL columns as non-nullable.
            esc.Write(CUShort(&H9)) ' nullable, updateable unknown
            Select Case col.Tipo
                Case TipoSql.Int : esc.Write(New Byte() {&H26, 4})
                Case TipoSql.BigInt : esc.Write(New Byte() {&H26, 8})
                Case TipoSql.SmallInt : esc.Write(New Byte() {&H26, 2})
                Case TipoSql.TinyInt : esc.Write(New Byte() {&H26, 1})
                Case TipoSql.Bit : esc.Write(New Byte() {&H68, 1})
                Case TipoSql.Money : esc.Write(New Byte() {&H6E, 8})
                Case TipoSql.Decimal : esc.Write(New Byte() {&H6A, 17, col.Precision, col.Escala})
                Case TipoSql.Float : esc.Write(New Byte() {&H6D, 8})
                Case TipoSql.DateTime : esc.Write(New Byte() {&H6F, 8})
                Case TipoSql.NVarChar
                    esc.Write(CByte(&HE7))
                    ' Every nvarchar and varbinary column is described as 8000 bytes, or as max
                    ' when a value is too long, whatever its declared length. SQL Server instead
                    ' reports the declared length.
                    esc.Write(If(largos(c), CUShort(&HFFFF), CUShort(8000)))
                    esc.Write(Colacion)
                Case TipoSql.VarBinary
                    esc.Write(CByte(&HA5))
                    esc.Write(If(largos(c), CUShort(&HFFFF), CUShort(8000)))
            End Select
            EscribeTextoB(If(col.Nombre, ""))
        Next
        For Each fila In r.Filas
            esc.Write(TOK_ROW)
            For c = 0 To columnas.Count - 1
                EscribeValor(columnas(c), fila(c), largos(c))
            Next
        Next
    End Sub

    Private Shared Function Texto(v As Object) As String
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Sub EscribeValor(col As ColumnaSql, v As Object, largo As Boolean)
        Dim nulo = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case col.Tipo
            Case TipoSql.NVarChar, TipoSql.VarBinary
                Dim bytes As Byte() = Nothing
                If Not nulo Then bytes = If(col.Tipo = TipoSql.NVarChar, Encoding.Unicode.GetBytes(Texto(v)), CType(v, Byte()))
                If largo Then
                    If nulo Then
                        esc.Write(ULong.MaxValue)
                    Else
                        esc.Write(CULng(bytes.Length))
                        If bytes.Length > 0 Then
                            esc.Write(CUInt(bytes.Length))
                            esc.Write(bytes)
                        End If
                        esc.Write(CUInt(0))
                    End If
                ElseIf nulo Then
                    esc.Write(CUShort(&HFFFF))
                Else
                    esc.Write(CUShort(bytes.Length))
                    esc.Write(bytes)
                End If
                Return
        End Select
        If nulo Then
            esc.Write(CByte(0))
            Return
        End If
        Select Case col.Tipo
            Case TipoSql.Int : esc.Write(CByte(4)) : esc.Write(Convert.ToInt32(v))
            Case TipoSql.BigInt : esc.Write(CByte(8)) : esc.Write(Convert.ToInt64(v))
            Case TipoSql.SmallInt : esc.Write(CByte(2)) : esc.Write(Convert.ToInt16(v))
            Case TipoSql.TinyInt : esc.Write(CByte(1)) : esc.Write(Convert.ToByte(v))
            Case TipoSql.Bit : esc.Write(CByte(1)) : esc.Write(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
            Case TipoSql.Money
                Dim n = Decimal.ToInt64(Decimal.Round(Convert.ToDecimal(v) * 10000D))
                esc.Write(CByte(8))
                esc.Write(CInt(n >> 32))
                esc.Write(CUInt(n And &HFFFFFFFFL))
            Case TipoSql.Decimal
                Dim d = Decimal.Round(Convert.ToDecimal(v), Math.Min(CInt(col.Escala), 28), MidpointRounding.AwayFromZero)
                ' The value's 96-bit integer and scale, brought to the column's scale.
                Dim bits = Decimal.GetBits(d)
                Dim mantisa = (New BigInteger(bits(2) And &HFFFFFFFFL) << 64) Or (New BigInteger(bits(1) And &HFFFFFFFFL) << 32) Or New BigInteger(bits(0) And &HFFFFFFFFL)
                mantisa *= BigInteger.Pow(10, col.Escala - ((bits(3) >> 16) And &HFF))
                Dim b(15) As Byte
                Dim bytesMantisa = mantisa.ToByteArray()
                Array.Copy(bytesMantisa, b, Math.Min(16, bytesMantisa.Length))
                esc.Write(CByte(17))
                esc.Write(If(d < 0, CByte(0), CByte(1)))
                esc.Write(b)
            Case TipoSql.Float : esc.Write(CByte(8)) : esc.Write(Convert.ToDouble(v))
            Case TipoSql.DateTime
                Dim f = Convert.ToDateTime(v)
                Dim dias = (f.Date - Base1900).Days
                Dim tercios = CLng(Math.Round(f.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                If tercios >= 300L * 86400 Then dias += 1 : tercios = 0
                esc.Write(CByte(8))
                esc.Write(dias)
                esc.Write(CUInt(tercios))
        End Select
    End Sub

#End Region
End Class

''' <summary>Little-endian reader over a request's payload.</summary>
Friend Class LectorTds
    Private ReadOnly datos As Byte()
    Private pos As Integer

    Public Sub New(datos As Byte(), inicio As Integer)
        Me.datos = datos
        pos = inicio
    End Sub

    Public ReadOnly Property Fin As Boolean
        Get
            Return pos >= datos.Length
        End Get
    End Property

    Public Function Mira() As Byte
        Return datos(pos)
    End Function

    Public Function Byte1() As Byte
        pos += 1
        Return datos(pos - 1)
    End Function

    Public Function Bytes(n As Integer) As Byte()
        If pos + n > datos.Length Then Throw New InvalidDataException("TDS request ends early")
        Dim r(n - 1) As Byte
        Array.Copy(datos, pos, r, 0, n)
        pos += n
        Return r
    End Function

    Public Function U16() As Integer
        pos += 2
        Return BitConverter.ToUInt16(datos, pos - 2)
    End Function

    Public Function I16() As Short
        pos += 2
        Return BitConverter.ToInt16(datos, pos - 2)
    End Function

    Public Function I32() As Integer
        pos += 4
        Return BitConverter.ToInt32(datos, pos - 4)
    End Function

    Public Function U32() As UInteger
        pos += 4
        Return BitConverter.ToUInt32(datos, pos - 4)
    End Function

    Public Function I64() As Long
        pos += 8
        Return BitConverter.ToInt64(datos, pos - 8)
    End Function

    ''' <summary>UCS-2 text of chars characters.</summary>
    Public Function Texto(chars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(chars * 2))
    End Function

    ''' <summary>B_VARCHAR.</summary>
    Public Function TextoB() As String
        Return Texto(Byte1())
    End Function

    ''' <summary>USHORT-length value; Nothing for NULL (0xFFFF).</summary>
    Public Function BytesU16() As Byte()
        Dim largo = U16()
        If largo = &HFFFF Then Return Nothing
        Return Bytes(largo)
    End Function

    ''' <summary>PLP value (chunks up to a zero terminator); Nothing for PLP NULL.</summary>
    Public Function Plp() As Byte()
        Dim total = I64()
        If total = -1 Then Return Nothing
        Dim r As New MemoryStream()
        Do
            Dim trozo = CInt(U32())
            If trozo = 0 Then Exit Do
            r.Write(Bytes(trozo), 0, trozo)
        Loop
        Return r.ToArray()
    End Function
End Class
