' Stand-in for SQL Server (not the real product): one client session. It runs the batch's DECLARE,
' SELECT @v =, IF/ELSE and BEGIN...END itself and sends every other statement, printed as PostgreSQL, to its
' own PostgreSQL connection.
Imports System.Globalization
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Npgsql

Public Class SesionPostgres
    Implements ISesionSql, IContextoTraduccion

    Private Class VariableLote
        Public TipoTsql As String
        Public TipoPg As String
        Public Valor As Object = DBNull.Value
    End Class

    Private ReadOnly _base As String
    Private ReadOnly _esquema As EsquemaTsql
    Private ReadOnly _con As NpgsqlConnection
    Private ReadOnly _variables As New Dictionary(Of String, VariableLote)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _parametros As New Dictionary(Of String, ParametroSql)(StringComparer.OrdinalIgnoreCase)
    Private _identidad As Object = DBNull.Value
    Private _filas As Integer
    Private _resultados As List(Of ResultadoSql)
    Private ReadOnly _traductor As TraductorTsql

    Public Sub New(cadenaBase As String, baseDeDatos As String, esquema As EsquemaTsql)
        _base = baseDeDatos
        _esquema = esquema
        _con = New NpgsqlConnection(cadenaBase)
        _con.Open()
        _traductor = New TraductorTsql(esquema, Me)
    End Sub

    Public ReadOnly Property BaseDeDatos As String Implements ISesionSql.BaseDeDatos
        Get
            Return _base
        End Get
    End Property

    Public Function Ejecuta(sql As String, parametros As IList(Of ParametroSql)) As List(Of ResultadoSql) Implements ISesionSql.Ejecuta
        ' The batch's variables, identity and row count start empty on every call. In SQL Server,
        ' @@IDENTITY keeps the session's last identity value across batches.
        _variables.Clear()
        _parametros.Clear()
        _identidad = DBNull.Value
        _filas = 0
        _resultados = New List(Of ResultadoSql)
        If parametros IsNot Nothing Then
            For Each p In parametros
                _parametros(p.Nombre) = p
            Next
        End If
        Try
            Dim script = TraductorTsql.Parsea(sql)
            For Each lote In script.Batches
                _variables.Clear()
                For Each st In lote.Statements
                    If Not Sentencia(st) Then Exit For
                Next
            Next
        Catch ex As ErrorSql
            ex.Resultados = _resultados
            Throw
        Catch ex As PostgresException
            Dim e = Convierte(ex)
            e.Resultados = _resultados
            Throw e
        Catch ex As NpgsqlException
            Throw New ErrorSql(ex.Message) With {.Resultados = _resultados}
        Catch ex As InvalidCastException
            Throw New ErrorSql("Conversion failed: " & ex.Message, 245) With {.Resultados = _resultados}
        Catch ex As OverflowException
            Throw New ErrorSql("Arithmetic overflow error: " & ex.Message, 8115) With {.Resultados = _resultados}
        End Try
        Return _resultados
    End Function

    ' ---------------------------------------------------------------- statements

    ''' <summary>Runs one statement; False when the batch stops (RETURN).</summary>
    Private Function Sentencia(st As TSqlStatement) As Boolean
        Select Case True
            Case TypeOf st Is SelectStatement
                Selecciona(DirectCast(st, SelectStatement))
            Case TypeOf st Is InsertStatement
                Inserta(DirectCast(st, InsertStatement).InsertSpecification)
            Case TypeOf st Is UpdateStatement
                Dim u = DirectCast(st, UpdateStatement)
                If u.WithCtesAndXmlNamespaces IsNot Nothing Then Throw New ErrorSql("The stand-in does not support WITH.")
                Cuenta(_traductor.Actualiza(u.UpdateSpecification))
            Case TypeOf st Is DeleteStatement
                Dim d = DirectCast(st, DeleteStatement)
                If d.WithCtesAndXmlNamespaces IsNot Nothing Then Throw New ErrorSql("The stand-in does not support WITH.")
                Cuenta(_traductor.Borra(d.DeleteSpecification))
            Case TypeOf st Is DeclareVariableStatement
                For Each d In DirectCast(st, DeclareVariableStatement).Declarations
                    Dim v As New VariableLote() With {.TipoTsql = TraductorTsql.NombreTipoTsql(d.DataType), .TipoPg = TraductorTsql.TipoPostgres(d.DataType)}
                    If d.Value IsNot Nothing Then v.Valor = Evalua(d.Value, v)
                    _variables(d.VariableName.Value) = v
                Next
            Case TypeOf st Is IfStatement
                Dim s = DirectCast(st, IfStatement)
                Dim cierto = Convert.ToInt32(Escalar("SELECT CASE WHEN " & _traductor.Bool(s.Predicate) & " THEN 1 ELSE 0 END")) = 1
                If cierto Then
                    Return Sentencia(s.ThenStatement)
                ElseIf s.ElseStatement IsNot Nothing Then
                    Return Sentencia(s.ElseStatement)
                End If
            Case TypeOf st Is BeginEndBlockStatement
                For Each interior In DirectCast(st, BeginEndBlockStatement).StatementList.Statements
                    If Not Sentencia(interior) Then Return False
                Next
            Case TypeOf st Is TruncateTableStatement
                Dim t = DirectCast(st, TruncateTableStatement)
                Ddl({"TRUNCATE TABLE " & TraductorTsql.NombreTabla(t.TableName) & " RESTART IDENTITY"})
            Case TypeOf st Is CreateTableStatement
                Ddl(_traductor.CreaTabla(DirectCast(st, CreateTableStatement), True))
            Case TypeOf st Is CreateViewStatement
                Ddl({_traductor.CreaVista(DirectCast(st, CreateViewStatement), True)})
            ' Because these SET statements do nothing here, SET NOCOUNT ON does not stop the row
            ' counts from being sent, and SET IDENTITY_INSERT neither allows nor forbids explicit
            ' identity values, unlike SQL Server.
            Case st.GetType().Name.Contains("Set") AndAlso Not TypeOf st Is SetVariableStatement
                ' SET NOCOUNT, ANSI_NULLS, QUOTED_IDENTIFIER, DATEFORMAT, TEXTSIZE, IDENTITY_INSERT...: accepted as no-ops.
            Case Else
                Throw New ErrorSql("The stand-in does not support the statement " & st.GetType().Name & ".")
        End Select
        Return True
    End Function

    Private Function Variable(nombre As String) As VariableLote
        Dim v As VariableLote = Nothing
        If Not _variables.TryGetValue(nombre, v) Then Throw New ErrorSql("Must declare the scalar variable """ & nombre & """.", 137)
        Return v
    End Function

    Private Function Evalua(e As ScalarExpression, v As VariableLote) As Object
        Return Valor(Escalar("SELECT CAST(" & _traductor.Expr(e) & " AS " & v.TipoPg & ")"), v.TipoTsql)
    End Function

    ''' <summary>A value read from PostgreSQL as the .NET type of the T-SQL type it is stored in.</summary>
    Private Shared Function Valor(o As Object, tipoTsql As String) As Object
        If o Is Nothing OrElse TypeOf o Is DBNull Then Return DBNull.Value
        Select Case tipoTsql
            Case "bit" : Return Convert.ToInt16(o) <> 0
            Case "tinyint" : Return Convert.ToByte(o)
            Case "smallint" : Return Convert.ToInt16(o)
            Case "int" : Return Convert.ToInt32(o)
            Case "bigint" : Return Convert.ToInt64(o)
        End Select
        Return o
    End Function

    Private Sub Selecciona(s As SelectStatement)
        If s.Into IsNot Nothing OrElse s.WithCtesAndXmlNamespaces IsNot Nothing Then Throw New ErrorSql("The stand-in does not support SELECT INTO / WITH.")
        Dim q = TryCast(s.QueryExpression, QuerySpecification)
        If q IsNot Nothing AndAlso q.SelectElements.Count > 0 AndAlso TypeOf q.SelectElements(0) Is SelectSetVariable Then
            ' SELECT @v = expr, ... [FROM ...]: the last row sets the variables.
            Dim destinos As New List(Of VariableLote)
            Dim asignaciones = q.SelectElements.ToList()
            q.SelectElements.Clear()
            For Each el In asignaciones
                Dim sv = TryCast(el, SelectSetVariable)
                If sv Is Nothing Then Throw New ErrorSql("A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.", 141)
                If sv.AssignmentKind <> AssignmentKind.Equals Then Throw New ErrorSql("The stand-in does not support compound assignment in SELECT.")
                destinos.Add(Variable(sv.Variable.Name))
                q.SelectElements.Add(New SelectScalarExpression() With {.Expression = sv.Expression})
            Next
            Dim texto = _traductor.Consulta(q, False)
            Dim filas = 0
            Dim ultima As Object() = Nothing
            Using cmd = Comando(texto), r = cmd.ExecuteReader()
                While r.Read()
                    filas += 1
                    ultima = New Object(r.FieldCount - 1) {}
                    r.GetValues(ultima)
                End While
            End Using
            If ultima IsNot Nothing Then
                For i = 0 To destinos.Count - 1
                    destinos(i).Valor = Valor(ultima(i), destinos(i).TipoTsql)
                Next
            End If
            _filas = filas
            _resultados.Add(New ResultadoSql() With {.FilasAfectadas = filas})
            Return
        End If
        Dim sql = _traductor.Consulta(s.QueryExpression, True)
        Dim origenes = _traductor.Origenes(s.QueryExpression)
        Dim resultado As ResultadoSql = Nothing
        resultado = Lee(sql, origenes)
        _filas = resultado.Filas.Count
        _resultados.Add(resultado)
    End Sub

    Private Sub Inserta(i As InsertSpecification)
        Dim tabla As TablaTsql = Nothing
        Dim explicita As Boolean
        Dim texto = _traductor.Inserta(i, tabla, explicita)
        Dim identidad = If(tabla Is Nothing, Nothing, tabla.ColumnaIdentidad())
        Dim filas = 0
        If identidad Is Nothing Then
            Using cmd = Comando(texto)
                filas = cmd.ExecuteNonQuery()
            End Using
        Else
            Using cmd = Comando(texto), r = cmd.ExecuteReader()
                While r.Read()
                    filas += 1
                    _identidad = Convert.ToDecimal(r.GetValue(0))
                End While
            End Using
            If explicita Then
                ' Keep the identity going after rows inserted with explicit keys.
                Dim t = """" & tabla.Nombre.ToLowerInvariant() & """"
                Dim c = """" & identidad.Nombre.ToLowerInvariant() & """"
                Using cmd = Comando("SELECT setval(pg_get_serial_sequence('" & t.Replace("'", "''") & "', '" & identidad.Nombre.ToLowerInvariant() & "'), COALESCE((SELECT MAX(" & c & ") FROM " & t & "), 0) + 1, false)")
                    cmd.ExecuteScalar()
                End Using
            End If
        End If
        _filas = filas
        _resultados.Add(New ResultadoSql() With {.FilasAfectadas = filas})
    End Sub

    Private Sub Cuenta(texto As String)
        Dim filas = 0
        Using cmd = Comando(texto)
            filas = cmd.ExecuteNonQuery()
        End Using
        _filas = filas
        _resultados.Add(New ResultadoSql() With {.FilasAfectadas = filas})
    End Sub

    Private Sub Ddl(sentencias As IEnumerable(Of String))
        For Each texto In sentencias
            Using cmd = Comando(texto)
                cmd.ExecuteNonQuery()
            End Using
        Next
        _resultados.Add(New ResultadoSql())
    End Sub

    ' ---------------------------------------------------------------- PostgreSQL

    Private Function Comando(texto As String) As NpgsqlCommand
        Return New NpgsqlCommand(texto, _con) With {.CommandTimeout = 0}
    End Function

    Private Function Escalar(texto As String) As Object
        Dim valor As Object = Nothing
        Using cmd = Comando(texto)
            valor = cmd.ExecuteScalar()
        End Using
        Return valor
    End Function

    Private Function Lee(texto As String, origenes As List(Of OrigenColumna)) As ResultadoSql
        Dim res As New ResultadoSql() With {.Columnas = New List(Of ColumnaSql)}
        Using cmd = Comando(texto), r = cmd.ExecuteReader()
            Dim n = r.FieldCount
            Dim usar = origenes IsNot Nothing AndAlso origenes.Count = n
            Dim tiposNet(n - 1) As Type
            For i = 0 To n - 1
                tiposNet(i) = r.GetFieldType(i)
            Next
            While r.Read()
                Dim fila(n - 1) As Object
                For i = 0 To n - 1
                    If r.IsDBNull(i) Then
                        fila(i) = DBNull.Value
                    ElseIf tiposNet(i) Is GetType(Object) OrElse tiposNet(i) Is Nothing Then
                        fila(i) = r.GetValue(i).ToString()
                    Else
                        fila(i) = r.GetValue(i)
                    End If
                Next
                res.Filas.Add(fila)
            End While
            For i = 0 To n - 1
                Dim origen = If(usar, origenes(i), Nothing)
                Dim col As New ColumnaSql()
                col.Nombre = If(origen IsNot Nothing, origen.Nombre, NombreColumna(r.GetName(i)))
                TipoColumna(col, i, tiposNet(i), If(origen Is Nothing, "", origen.Tipo), origen, res.Filas)
                res.Columnas.Add(col)
            Next
            res.FilasAfectadas = res.Filas.Count
        End Using
        Return res
    End Function

    Private Function NombreColumna(nombrePg As String) As String
        If nombrePg = "?column?" Then Return ""
        For Each t In _esquema.Tablas.Values
            Dim c = t.Columna(nombrePg)
            If c IsNot Nothing Then Return c.Nombre
        Next
        Return nombrePg
    End Function

    ''' <summary>The TipoSql of a result column, converting its values to the matching .NET type.</summary>
    Private Shared Sub TipoColumna(col As ColumnaSql, i As Integer, tipoNet As Type, tipoTsql As String, origen As OrigenColumna, filas As List(Of Object()))
        Dim convierte As Func(Of Object, Object) = Nothing
        Select Case True
            Case tipoNet Is GetType(Short) AndAlso tipoTsql = "bit"
                col.Tipo = TipoSql.Bit
                convierte = Function(v) CShort(v) <> 0
            Case tipoNet Is GetType(Short) AndAlso tipoTsql = "tinyint"
                col.Tipo = TipoSql.TinyInt
                convierte = Function(v) CByte(CShort(v))
            Case tipoNet Is GetType(Short)
                col.Tipo = TipoSql.SmallInt
            Case tipoNet Is GetType(Integer)
                col.Tipo = TipoSql.Int
            Case tipoNet Is GetType(Long)
                col.Tipo = TipoSql.BigInt
            Case tipoNet Is GetType(Decimal) AndAlso (tipoTsql = "money" OrElse tipoTsql = "smallmoney")
                col.Tipo = TipoSql.Money
                col.Precision = 19 : col.Escala = 4
            Case tipoNet Is GetType(Decimal)
                col.Tipo = TipoSql.Decimal
                If origen IsNot Nothing AndAlso (tipoTsql = "decimal" OrElse tipoTsql = "numeric") AndAlso origen.Precision > 0 Then
                    col.Precision = CByte(origen.Precision) : col.Escala = CByte(origen.Escala)
                Else
                    Dim escala = 0
                    For Each f In filas
                        If TypeOf f(i) Is Decimal Then escala = Math.Max(escala, CInt((Decimal.GetBits(CDec(f(i)))(3) >> 16) And &HFF))
                    Next
                    escala = Math.Min(escala, 18)
                    col.Precision = 38 : col.Escala = CByte(escala)
                    Dim e = escala
                    convierte = Function(v) Math.Round(CDec(v), e)
                End If
            Case tipoNet Is GetType(Double)
                col.Tipo = TipoSql.Float
            Case tipoNet Is GetType(DateTime)
                col.Tipo = TipoSql.DateTime
            Case tipoNet Is GetType(Boolean)
                col.Tipo = TipoSql.Bit
            Case tipoNet Is GetType(Byte())
                col.Tipo = TipoSql.VarBinary
            Case tipoNet Is GetType(String)
                col.Tipo = TipoSql.NVarChar
            Case Else
                col.Tipo = TipoSql.NVarChar
                convierte = Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)
        End Select
        If convierte IsNot Nothing Then
            For Each f In filas
                If Not TypeOf f(i) Is DBNull Then f(i) = convierte(f(i))
            Next
        End If
    End Sub

    Private Shared Function Convierte(ex As PostgresException) As ErrorSql
        Select Case ex.SqlState
            Case "22012" : Return New ErrorSql("Divide by zero error encountered.", 8134)
            Case "23505" : Return New ErrorSql("Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key. " & ex.MessageText, 2627)
            Case "23502" : Return New ErrorSql("Cannot insert the value NULL into column '" & ex.ColumnName & "', table '" & ex.TableName & "'; column does not allow nulls.", 515)
            Case "23503", "23514" : Return New ErrorSql("The statement conflicted with a constraint. " & ex.MessageText, 547)
            Case "42P01" : Return New ErrorSql("Invalid object name. " & ex.MessageText, 208)
            Case "42703" : Return New ErrorSql("Invalid column name. " & ex.MessageText, 207)
            Case "42702" : Return New ErrorSql("Ambiguous column name. " & ex.MessageText, 209)
            Case "21000" : Return New ErrorSql("Subquery returned more than 1 value. This is not permitted when the subquery follows =, !=, <, <= , >, >= or when the subquery is used as an expression.", 512)
            Case "22007", "22008" : Return New ErrorSql("Conversion failed when converting date and/or time from character string. " & ex.MessageText, 241)
            Case "22P02" : Return New ErrorSql("Conversion failed. " & ex.MessageText, 245)
            Case "22003" : Return New ErrorSql("Arithmetic overflow error. " & ex.MessageText, 8115)
            Case "42601" : Return New ErrorSql("Incorrect syntax. " & ex.MessageText, 102)
        End Select
        Return New ErrorSql(ex.MessageText & " (PostgreSQL " & ex.SqlState & ")")
    End Function

    ' ---------------------------------------------------------------- values as SQL text

    Public Function ValorVariable(nombre As String) As String Implements IContextoTraduccion.ValorVariable
        Dim v As VariableLote = Nothing
        If _variables.TryGetValue(nombre, v) Then Return Literal(v.Valor, v.TipoPg)
        Dim p As ParametroSql = Nothing
        If _parametros.TryGetValue(nombre, p) Then
            If p.Valor Is Nothing OrElse TypeOf p.Valor Is DBNull Then
                If p.Tipo = TipoSql.NVarChar Then Return "NULL"
                Return Literal(DBNull.Value, TipoPgDe(p.Tipo))
            End If
            Return Literal(p.Valor, TipoPgDe(p.Tipo))
        End If
        Return Nothing
    End Function

    Public Function UltimaIdentidad() As String Implements IContextoTraduccion.UltimaIdentidad
        Return Literal(_identidad, "numeric(38,0)", True)
    End Function

    Public Function FilasUltimaSentencia() As String Implements IContextoTraduccion.FilasUltimaSentencia
        Return _filas.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Shared Function TipoPgDe(t As TipoSql) As String
        Select Case t
            Case TipoSql.Int : Return "integer"
            Case TipoSql.BigInt : Return "bigint"
            Case TipoSql.SmallInt, TipoSql.TinyInt, TipoSql.Bit : Return "smallint"
            Case TipoSql.Money : Return "numeric(19,4)"
            Case TipoSql.Decimal : Return "numeric"
            Case TipoSql.Float : Return "double precision"
            Case TipoSql.DateTime : Return "timestamp(3)"
            Case TipoSql.VarBinary : Return "bytea"
        End Select
        Return "citext"
    End Function

    ''' <summary>A value as a PostgreSQL literal; strings go untyped so PostgreSQL converts them where they are used, as SQL Server does.</summary>
    Public Shared Function Literal(v As Object, tipoPg As String, Optional tipado As Boolean = False) As String
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return "CAST(NULL AS " & tipoPg & ")"
        Dim texto As String
        Select Case True
            Case TypeOf v Is String
                Return TraductorTsql.LiteralTexto(CStr(v))
            Case TypeOf v Is Boolean
                texto = If(CBool(v), "1", "0")
            Case TypeOf v Is DateTime
                Return "CAST('" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & "' AS timestamp(3))"
            Case TypeOf v Is Byte()
                Return "CAST('\x" & Convert.ToHexString(DirectCast(v, Byte())) & "' AS bytea)"
            Case TypeOf v Is Double
                Dim d = Convert.ToDouble(v)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Return "CAST('" & d.ToString(CultureInfo.InvariantCulture) & "' AS double precision)"
                texto = d.ToString("R", CultureInfo.InvariantCulture)
            Case TypeOf v Is IFormattable
                texto = DirectCast(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Case Else
                Return TraductorTsql.LiteralTexto(v.ToString())
        End Select
        If tipado Then texto = "CAST(" & texto & " AS " & tipoPg & ")"
        If texto.StartsWith("-", StringComparison.Ordinal) Then texto = "(" & texto & ")"
        Return texto
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _con.Dispose()
    End Sub
End Class
