' Stand-in for SQL Server (not the real product): prints the T-SQL that ScriptDom parsed as PostgreSQL text,
' rewriting the T-SQL-only forms (names, types, TOP, CONVERT, ISNULL, DATEPART/DATEADD/DATEDIFF, variables...).
Imports System.Globalization
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>One column as the T-SQL schema script declares it.</summary>
Public Class ColumnaTsql
    Public Nombre As String
    ''' <summary>T-SQL type name in lower case (int, bit, money, varchar, ...); "" when unknown.</summary>
    Public Tipo As String = ""
    Public Precision As Integer
    Public Escala As Integer
    Public Identidad As Boolean
End Class

''' <summary>A table or view of the T-SQL schema script, with its columns in declared order.</summary>
Public Class TablaTsql
    Public Nombre As String
    Public Columnas As New List(Of ColumnaTsql)
    Public ClavePrimaria As New List(Of String)
    Public EsVista As Boolean

    Public Function Columna(nombre As String) As ColumnaTsql
        For Each c In Columnas
            If String.Equals(c.Nombre, nombre, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Public Function ColumnaIdentidad() As ColumnaTsql
        For Each c In Columnas
            If c.Identidad Then Return c
        Next
        Return Nothing
    End Function
End Class

''' <summary>The declared names and types of one database (from its script), to give result columns their case and type.</summary>
Public Class EsquemaTsql
    Public Tablas As New Dictionary(Of String, TablaTsql)(StringComparer.OrdinalIgnoreCase)

    Public Function Tabla(nombre As String) As TablaTsql
        Dim t As TablaTsql = Nothing
        If nombre IsNot Nothing AndAlso Tablas.TryGetValue(nombre, t) Then Return t
        Return Nothing
    End Function
End Class

''' <summary>What the printer asks the session for: the values of variables and parameters, the last identity.</summary>
Public Interface IContextoTraduccion
    ''' <summary>SQL text (a literal) for @name, or Nothing when no such variable or parameter.</summary>
    Function ValorVariable(nombre As String) As String
    Function UltimaIdentidad() As String
    Function FilasUltimaSentencia() As String
End Interface

''' <summary>Where a result column comes from: its name as SQL Server would give it and the T-SQL type behind it.</summary>
Public Class OrigenColumna
    Public Nombre As String = ""
    Public Tipo As String = ""
    Public Precision As Integer
    Public Escala As Integer
End Class

Public Class TraductorTsql
    Private ReadOnly _esquema As EsquemaTsql
    Private ReadOnly _contexto As IContextoTraduccion

    Public Sub New(esquema As EsquemaTsql, contexto As IContextoTraduccion)
        _esquema = esquema
        _contexto = contexto
    End Sub

    Public Shared Function Parsea(sql As String) As TSqlScript
        Dim parser As New TSql160Parser(True)
        Dim errores As IList(Of ParseError) = Nothing
        Dim arbol = parser.Parse(New IO.StringReader(sql), errores)
        If errores IsNot Nothing AndAlso errores.Count > 0 Then
            Dim e = errores(0)
            Throw New ErrorSql("Incorrect syntax near line " & e.Line & ", column " & e.Column & ": " & e.Message, 102)
        End If
        Return DirectCast(arbol, TSqlScript)
    End Function

    ' ---------------------------------------------------------------- names

    Public Shared Function Nombre(id As Identifier) As String
        Return """" & id.Value.ToLowerInvariant().Replace("""", """""") & """"
    End Function

    Public Shared Function NombreTabla(s As SchemaObjectName) As String
        Return Nombre(s.BaseIdentifier)
    End Function

    Private Function Columna(c As ColumnReferenceExpression) As String
        Select Case c.ColumnType
            Case ColumnType.Wildcard
                If c.MultiPartIdentifier Is Nothing Then Return "*"
            Case ColumnType.IdentityCol, ColumnType.RowGuidCol
                Throw New ErrorSql("$IDENTITY / $ROWGUID are not supported by the stand-in.")
        End Select
        ' Database and schema parts are dropped, so dbo.T and other.T name the same table here,
        ' while SQL Server resolves each schema and database separately.
        Dim ids = c.MultiPartIdentifier.Identifiers
        ' Keep at most table.column (drop database and schema parts).
        Dim desde = Math.Max(0, ids.Count - 2)
        Dim partes As New List(Of String)
        For i = desde To ids.Count - 1
            partes.Add(Nombre(ids(i)))
        Next
        Dim texto = String.Join(".", partes)
        If c.ColumnType = ColumnType.Wildcard Then texto &= ".*"
        Return texto
    End Function

    ' ---------------------------------------------------------------- types

    ''' <summary>PostgreSQL type for a T-SQL type.</summary>
    Public Shared Function TipoPostgres(tipo As DataTypeReference) As String
        Dim nombreTipo = NombreTipoTsql(tipo)
        Dim p = ParametrosTipo(tipo)
        Select Case nombreTipo
            Case "int", "integer" : Return "integer"
            Case "bigint" : Return "bigint"
            ' tinyint and bit become smallint with no range check, so a bit column can hold 5 or
            ' -1 and a tinyint column 300; SQL Server stores any nonzero value put in a bit as 1
            ' and rejects tinyint values outside 0 to 255.
            Case "smallint", "tinyint", "bit" : Return "smallint"
            Case "money" : Return "numeric(19,4)"
            Case "smallmoney" : Return "numeric(10,4)"
            Case "float"
                If p.Count > 0 AndAlso p(0) <= 24 Then Return "real"
                Return "double precision"
            Case "real" : Return "real"
            Case "decimal", "numeric"
                If p.Count = 0 Then Return "numeric(18,0)"
                If p.Count = 1 Then Return "numeric(" & p(0) & ",0)"
                Return "numeric(" & p(0) & "," & p(1) & ")"
            ' datetime keeps whole milliseconds here, while SQL Server rounds datetime to steps of
            ' .000, .003 and .007 seconds, so 10:00:00.001 reads back as 10:00:00.000 there but
            ' unchanged here.
            Case "datetime", "smalldatetime" : Return "timestamp(3)"
            Case "datetime2" : Return "timestamp"
            Case "date" : Return "date"
            Case "time" : Return "time"
            Case "datetimeoffset" : Return "timestamptz"
            ' Every character type becomes citext and loses its declared length, so a value longer
            ' than varchar(10) is stored whole, where SQL Server rejects it as truncated; char(n)
            ' values are not padded with spaces here either.
            Case "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "xml" : Return "citext"
            ' timestamp and rowversion become plain bytea with no value of their own, while in SQL
            ' Server such a column is filled and changed by the server on every insert and update.
            Case "varbinary", "binary", "image", "timestamp", "rowversion" : Return "bytea"
            Case "uniqueidentifier" : Return "uuid"
            Case Else : Return nombreTipo
        End Select
    End Function

    Public Shared Function NombreTipoTsql(tipo As DataTypeReference) As String
        Dim sdt = TryCast(tipo, SqlDataTypeReference)
        If sdt IsNot Nothing Then
            Select Case sdt.SqlDataTypeOption
                Case SqlDataTypeOption.Int : Return "int"
                Case SqlDataTypeOption.BigInt : Return "bigint"
                Case SqlDataTypeOption.SmallInt : Return "smallint"
                Case SqlDataTypeOption.TinyInt : Return "tinyint"
                Case SqlDataTypeOption.Bit : Return "bit"
                Case SqlDataTypeOption.Money : Return "money"
                Case SqlDataTypeOption.SmallMoney : Return "smallmoney"
                Case SqlDataTypeOption.Float : Return "float"
                Case SqlDataTypeOption.Real : Return "real"
                Case SqlDataTypeOption.Decimal : Return "decimal"
                Case SqlDataTypeOption.Numeric : Return "numeric"
                Case SqlDataTypeOption.DateTime : Return "datetime"
                Case SqlDataTypeOption.SmallDateTime : Return "smalldatetime"
                Case SqlDataTypeOption.DateTime2 : Return "datetime2"
                Case SqlDataTypeOption.Date : Return "date"
                Case SqlDataTypeOption.Time : Return "time"
                Case SqlDataTypeOption.DateTimeOffset : Return "datetimeoffset"
                Case SqlDataTypeOption.Char : Return "char"
                Case SqlDataTypeOption.VarChar : Return "varchar"
                Case SqlDataTypeOption.NChar : Return "nchar"
                Case SqlDataTypeOption.NVarChar : Return "nvarchar"
                Case SqlDataTypeOption.Text : Return "text"
                Case SqlDataTypeOption.NText : Return "ntext"
                Case SqlDataTypeOption.VarBinary : Return "varbinary"
                Case SqlDataTypeOption.Binary : Return "binary"
                Case SqlDataTypeOption.Image : Return "image"
                Case SqlDataTypeOption.UniqueIdentifier : Return "uniqueidentifier"
                Case SqlDataTypeOption.Timestamp : Return "timestamp"
                Case SqlDataTypeOption.Rowversion : Return "rowversion"
            End Select
        End If
        Return tipo.Name.BaseIdentifier.Value.ToLowerInvariant()
    End Function

    ''' <summary>Numeric parameters of a type: (18,2) → {18, 2}; max → {-1}.</summary>
    Public Shared Function ParametrosTipo(tipo As DataTypeReference) As List(Of Integer)
        Dim lista As New List(Of Integer)
        Dim p = TryCast(tipo, ParameterizedDataTypeReference)
        If p IsNot Nothing Then
            For Each l In p.Parameters
                If TypeOf l Is MaxLiteral Then
                    lista.Add(-1)
                Else
                    Dim n As Integer
                    If Integer.TryParse(l.Value, n) Then lista.Add(n)
                End If
            Next
        End If
        Return lista
    End Function

    Private Function Conversion(tipo As DataTypeReference, valor As ScalarExpression) As String
        Dim nombreTipo = NombreTipoTsql(tipo)
        Dim p = ParametrosTipo(tipo)
        Dim interno = TryCast(valor, FunctionCall)
        Dim x = Expr(valor)
        Select Case nombreTipo
            Case "bit"
                ' Only NULL and 0 are told apart from 1 here; SQL Server also converts the strings
                ' 'TRUE' and 'FALSE' to 1 and 0.
                Return "CAST(CASE WHEN (" & x & ") IS NULL THEN NULL WHEN (" & x & ") = 0 THEN 0 ELSE 1 END AS smallint)"
            Case "char", "varchar", "nchar", "nvarchar", "sysname"
                If interno IsNot Nothing AndAlso interno.FunctionName.Value.ToUpperInvariant() = "DECRYPTBYPASSPHRASE" Then
                    x = "convert_from(" & x & ", 'UTF8')"
                End If
                If p.Count > 0 AndAlso p(0) > 0 Then
                    Return "CAST(CAST(" & x & " AS varchar(" & p(0) & ")) AS citext)"
                End If
                ' A CAST to varchar with no length keeps the whole text here, while SQL Server
                ' cuts it to 30 characters.
                Return "CAST(" & x & " AS citext)"
            Case "datetime", "smalldatetime", "datetime2", "date"
                ' Through text so a string of any string type converts.
                Return "CAST(CAST(" & x & " AS text) AS " & TipoPostgres(tipo) & ")"
            Case Else
                Return "CAST(" & x & " AS " & TipoPostgres(tipo) & ")"
        End Select
    End Function

    ' ---------------------------------------------------------------- expressions

    Public Function Expr(e As ScalarExpression) As String
        If e Is Nothing Then Return "NULL"
        Select Case True
            Case TypeOf e Is ColumnReferenceExpression
                Return Columna(DirectCast(e, ColumnReferenceExpression))
            Case TypeOf e Is IntegerLiteral, TypeOf e Is NumericLiteral, TypeOf e Is RealLiteral
                Return DirectCast(e, Literal).Value
            Case TypeOf e Is MoneyLiteral
                Return DirectCast(e, Literal).Value.TrimStart("$"c)
            Case TypeOf e Is StringLiteral
                Return LiteralTexto(DirectCast(e, StringLiteral).Value)
            Case TypeOf e Is NullLiteral
                Return "NULL"
            Case TypeOf e Is DefaultLiteral
                Return "DEFAULT"
            Case TypeOf e Is BinaryLiteral
                Dim v = DirectCast(e, BinaryLiteral).Value
                If v.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then v = v.Substring(2)
                Return "CAST('\x" & v & "' AS bytea)"
            Case TypeOf e Is UnaryExpression
                Dim u = DirectCast(e, UnaryExpression)
                Select Case u.UnaryExpressionType
                    Case UnaryExpressionType.Negative : Return "(-" & Expr(u.Expression) & ")"
                    Case UnaryExpressionType.BitwiseNot : Return "(~" & Expr(u.Expression) & ")"
                    Case Else : Return Expr(u.Expression)
                End Select
            Case TypeOf e Is BinaryExpression
                Dim b = DirectCast(e, BinaryExpression)
                Dim op As String
                Select Case b.BinaryExpressionType
                    ' + is printed unchanged even between strings; SQL Server uses + to
                    ' concatenate strings, which PostgreSQL writes as ||, so 'a' + 'b' does not
                    ' give 'ab' here.
                    Case BinaryExpressionType.Add : op = "+"
                    Case BinaryExpressionType.Subtract : op = "-"
                    Case BinaryExpressionType.Multiply : op = "*"
                    Case BinaryExpressionType.Divide : op = "/"
                    Case BinaryExpressionType.Modulo : op = "%"
                    Case BinaryExpressionType.BitwiseAnd : op = "&"
                    Case BinaryExpressionType.BitwiseOr : op = "|"
                    Case Else : op = "#"
                End Select
                Return "(" & Expr(b.FirstExpression) & " " & op & " " & Expr(b.SecondExpression) & ")"
            Case TypeOf e Is ParenthesisExpression
                Return "(" & Expr(DirectCast(e, ParenthesisExpression).Expression) & ")"
            Case TypeOf e Is ScalarSubquery
                Return "(" & Consulta(DirectCast(e, ScalarSubquery).QueryExpression, False) & ")"
            Case TypeOf e Is SearchedCaseExpression
                Dim c = DirectCast(e, SearchedCaseExpression)
                Dim sb As New StringBuilder("CASE")
                For Each w In c.WhenClauses
                    sb.Append(" WHEN ").Append(Bool(w.WhenExpression)).Append(" THEN ").Append(Expr(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(c.ElseExpression))
                Return sb.Append(" END").ToString()
            Case TypeOf e Is SimpleCaseExpression
                Dim c = DirectCast(e, SimpleCaseExpression)
                Dim sb As New StringBuilder("CASE ")
                sb.Append(Expr(c.InputExpression))
                For Each w In c.WhenClauses
                    sb.Append(" WHEN ").Append(Expr(w.WhenExpression)).Append(" THEN ").Append(Expr(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(c.ElseExpression))
                Return sb.Append(" END").ToString()
            Case TypeOf e Is CoalesceExpression
                Return "COALESCE(" & Lista(DirectCast(e, CoalesceExpression).Expressions) & ")"
            Case TypeOf e Is NullIfExpression
                Dim n = DirectCast(e, NullIfExpression)
                Return "NULLIF(" & Expr(n.FirstExpression) & ", " & Expr(n.SecondExpression) & ")"
            Case TypeOf e Is IIfCall
                Dim i = DirectCast(e, IIfCall)
                Return "CASE WHEN " & Bool(i.Predicate) & " THEN " & Expr(i.ThenExpression) & " ELSE " & Expr(i.ElseExpression) & " END"
            Case TypeOf e Is CastCall
                Dim c = DirectCast(e, CastCall)
                Return Conversion(c.DataType, c.Parameter)
            ' The style argument of CONVERT is not passed on, so CONVERT(varchar, d, 112) converts
            ' like a plain CAST instead of in the format that style selects in SQL Server.
            Case TypeOf e Is ConvertCall
                Dim c = DirectCast(e, ConvertCall)
                Return Conversion(c.DataType, c.Parameter)
            ' TRY_CAST and TRY_CONVERT print the same cast as CAST, so a value that can't be
            ' converted raises an error here, where SQL Server returns NULL.
            Case TypeOf e Is TryCastCall
                Dim c = DirectCast(e, TryCastCall)
                Return Conversion(c.DataType, c.Parameter)
            Case TypeOf e Is TryConvertCall
                Dim c = DirectCast(e, TryConvertCall)
                Return Conversion(c.DataType, c.Parameter)
            Case TypeOf e Is LeftFunctionCall
                Return "left(" & Lista(DirectCast(e, LeftFunctionCall).Parameters) & ")"
            Case TypeOf e Is RightFunctionCall
                Return "right(" & Lista(DirectCast(e, RightFunctionCall).Parameters) & ")"
            Case TypeOf e Is FunctionCall
                Return Funcion(DirectCast(e, FunctionCall))
            Case TypeOf e Is VariableReference
                Return Variable(DirectCast(e, VariableReference).Name)
            Case TypeOf e Is GlobalVariableExpression
                Return VariableGlobal(DirectCast(e, GlobalVariableExpression).Name)
            Case TypeOf e Is ParameterlessCall
                Dim p = DirectCast(e, ParameterlessCall)
                ' Every other parameterless call (CURRENT_USER, SESSION_USER, SYSTEM_USER, USER)
                ' gives the fixed text dbo, while SQL Server gives the actual user or login name.
                If p.ParameterlessCallType = ParameterlessCallType.CurrentTimestamp Then Return "getdate()"
                Return "CAST('dbo' AS citext)"
        End Select
        Throw New ErrorSql("The stand-in does not support the expression " & e.GetType().Name & ".")
    End Function

    Public Shared Function LiteralTexto(v As String) As String
        Return "'" & v.Replace(ChrW(0), "").Replace("'", "''") & "'"
    End Function

    Private Function Lista(expresiones As IList(Of ScalarExpression)) As String
        Dim partes As New List(Of String)
        For Each x In expresiones
            partes.Add(Expr(x))
        Next
        Return String.Join(", ", partes)
    End Function

    Private Function Variable(nombreVar As String) As String
        Dim v = _contexto.ValorVariable(nombreVar)
        If v Is Nothing Then Throw New ErrorSql("Must declare the scalar variable """ & nombreVar & """.", 137)
        Return v
    End Function

    Private Function VariableGlobal(nombreVar As String) As String
        Select Case nombreVar.ToUpperInvariant()
            ' @@DATEFIRST is fixed at 7, and @@TRANCOUNT and @@ERROR at 0, whatever the session
            ' did; in SQL Server SET DATEFIRST changes the first, BEGIN TRANSACTION raises the
            ' second and a failed statement sets the third.
            Case "@@DATEFIRST" : Return "7"
            Case "@@IDENTITY" : Return _contexto.UltimaIdentidad()
            Case "@@ROWCOUNT" : Return _contexto.FilasUltimaSentencia()
            Case "@@TRANCOUNT" : Return "0"
            Case "@@SPID" : Return "pg_backend_pid()"
            Case "@@VERSION" : Return "'Microsoft SQL Server stand-in on ' || version()"
            Case "@@ERROR" : Return "0"
        End Select
        ' A local variable whose name starts with @@ (DECLARE @@EsteCheque int).
        Return Variable(nombreVar)
    End Function

    Private Shared Function Unidad(e As ScalarExpression) As String
        Dim texto As String
        Dim c = TryCast(e, ColumnReferenceExpression)
        If c IsNot Nothing Then
            texto = c.MultiPartIdentifier.Identifiers(c.MultiPartIdentifier.Count - 1).Value
        ElseIf TypeOf e Is Literal Then
            texto = DirectCast(e, Literal).Value
        Else
            Throw New ErrorSql("Invalid date part.", 155)
        End If
        Select Case texto.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "'yy'"
            Case "quarter", "qq", "q" : Return "'qq'"
            Case "month", "mm", "m" : Return "'mm'"
            Case "dayofyear", "dy", "y" : Return "'dy'"
            Case "day", "dd", "d" : Return "'dd'"
            Case "week", "wk", "ww" : Return "'wk'"
            Case "weekday", "dw", "w" : Return "'dw'"
            Case "hour", "hh" : Return "'hh'"
            Case "minute", "mi", "n" : Return "'mi'"
            Case "second", "ss", "s" : Return "'ss'"
            Case "millisecond", "ms" : Return "'ms'"
        End Select
        ' SQL Server also accepts date parts such as microsecond, nanosecond, iso_week and
        ' tzoffset; these raise error 155 here.
        Throw New ErrorSql("'" & texto & "' is not a recognized datepart option.", 155)
    End Function

    Private Function Fecha(e As ScalarExpression) As String
        If TypeOf e Is StringLiteral Then Return "CAST(" & Expr(e) & " AS timestamp)"
        Return "CAST(CAST(" & Expr(e) & " AS text) AS timestamp)"
    End Function

    Private Function Funcion(f As FunctionCall) As String
        Dim p = f.Parameters
        Dim nombreFuncion = f.FunctionName.Value.ToUpperInvariant()
        Select Case nombreFuncion
            ' ISNULL becomes COALESCE, but SQL Server gives ISNULL the type of its first argument,
            ' so ISNULL on a NULL varchar(3) column with 'abcdef' returns 'abc' there and 'abcdef'
            ' here.
            Case "ISNULL" : Return "COALESCE(" & Lista(p) & ")"
            ' SYSDATETIME and CURRENT_TIMESTAMP print the same call as GETDATE, while in SQL
            ' Server SYSDATETIME returns datetime2(7), with more fractional digits than the
            ' datetime of GETDATE.
            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP" : Return "getdate()"
            Case "GETUTCDATE", "SYSUTCDATETIME" : Return "CAST((statement_timestamp() AT TIME ZONE 'UTC') AS timestamp(3))"
            Case "DATEADD" : Return "dateadd(" & Unidad(p(0)) & ", " & Expr(p(1)) & ", " & Fecha(p(2)) & ")"
            Case "DATEDIFF" : Return "datediff(" & Unidad(p(0)) & ", " & Fecha(p(1)) & ", " & Fecha(p(2)) & ")"
            Case "DATEPART" : Return "datepart(" & Unidad(p(0)) & ", " & Fecha(p(1)) & ")"
            Case "YEAR" : Return "datepart('yy', " & Fecha(p(0)) & ")"
            Case "MONTH" : Return "datepart('mm', " & Fecha(p(0)) & ")"
            Case "DAY" : Return "datepart('dd', " & Fecha(p(0)) & ")"
            Case "LEN" : Return "len(" & Lista(p) & ")"
            ' octet_length counts the UTF-8 bytes of the text, while SQL Server's DATALENGTH
            ' counts two bytes per character of nvarchar, so DATALENGTH(N'abc') is 6 there and 3
            ' here.
            Case "DATALENGTH" : Return "octet_length(" & Lista(p) & ")"
            Case "CHARINDEX" : Return "charindex(" & Lista(p) & ")"
            Case "SUBSTRING" : Return "substring(CAST(" & Expr(p(0)) & " AS text), " & Expr(p(1)) & ", " & Expr(p(2)) & ")"
            Case "CHAR", "NCHAR" : Return "chr(" & Lista(p) & ")"
            Case "SPACE" : Return "repeat(' ', " & Lista(p) & ")"
            Case "REPLICATE" : Return "repeat(" & Lista(p) & ")"
            Case "CEILING" : Return "ceil(" & Lista(p) & ")"
            ' IDENT_CURRENT ignores its table argument and returns the session's last identity, as
            ' SCOPE_IDENTITY does; SQL Server returns the last identity made for that table in any
            ' session or scope.
            Case "SCOPE_IDENTITY", "IDENT_CURRENT" : Return _contexto.UltimaIdentidad()
            Case "NEWID" : Return "gen_random_uuid()"
            Case "HOST_NAME" : Return "CAST(" & LiteralTexto(Environment.MachineName) & " AS citext)"
            Case "DB_NAME" : Return "CAST(current_database() AS citext)"
            Case "OBJECT_ID" : Return "CAST(CAST(to_regclass(lower(regexp_replace(" & Expr(p(0)) & ", '^(dbo\.|\[dbo\]\.)', '', 'i'))) AS oid) AS bigint)"
            ' COUNT and COUNT_BIG return before the OVER check below, so COUNT(*) OVER (PARTITION
            ' BY x) loses its window and is printed as a plain aggregate, where SQL Server counts
            ' per window.
            Case "COUNT", "COUNT_BIG"
                Dim interior As String
                If p.Count = 1 AndAlso TypeOf p(0) Is ColumnReferenceExpression AndAlso DirectCast(p(0), ColumnReferenceExpression).ColumnType = ColumnType.Wildcard Then
                    interior = "*"
                Else
                    interior = Lista(p)
                End If
                If f.UniqueRowFilter = UniqueRowFilter.Distinct Then interior = "DISTINCT " & interior
                If nombreFuncion = "COUNT" Then Return "CAST(count(" & interior & ") AS integer)"
                Return "count(" & interior & ")"
        End Select
        If f.OverClause IsNot Nothing Then Throw New ErrorSql("The stand-in does not support OVER clauses.")
        Dim prefijo = If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
        Return f.FunctionName.Value.ToLowerInvariant() & "(" & prefijo & Lista(p) & ")"
    End Function

    ' ---------------------------------------------------------------- predicates

    Public Function Bool(b As BooleanExpression) As String
        Select Case True
            Case TypeOf b Is BooleanComparisonExpression
                Dim c = DirectCast(b, BooleanComparisonExpression)
                Dim op As String
                Select Case c.ComparisonType
                    Case BooleanComparisonType.Equals : op = "="
                    Case BooleanComparisonType.GreaterThan : op = ">"
                    Case BooleanComparisonType.LessThan : op = "<"
                    Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : op = ">="
                    Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : op = "<="
                    Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = "<>"
                    Case Else : Throw New ErrorSql("The stand-in does not support the comparison " & c.ComparisonType.ToString() & ".")
                End Select
                Return "(" & Expr(c.FirstExpression) & " " & op & " " & Expr(c.SecondExpression) & ")"
            Case TypeOf b Is BooleanBinaryExpression
                Dim c = DirectCast(b, BooleanBinaryExpression)
                Dim op = If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ")
                Return "(" & Bool(c.FirstExpression) & op & Bool(c.SecondExpression) & ")"
            Case TypeOf b Is BooleanNotExpression
                Return "(NOT " & Bool(DirectCast(b, BooleanNotExpression).Expression) & ")"
            Case TypeOf b Is BooleanParenthesisExpression
                Return "(" & Bool(DirectCast(b, BooleanParenthesisExpression).Expression) & ")"
            Case TypeOf b Is BooleanIsNullExpression
                Dim c = DirectCast(b, BooleanIsNullExpression)
                Return "(" & Expr(c.Expression) & If(c.IsNot, " IS NOT NULL)", " IS NULL)")
            Case TypeOf b Is BooleanTernaryExpression
                Dim c = DirectCast(b, BooleanTernaryExpression)
                Dim op = If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ")
                Return "(" & Expr(c.FirstExpression) & op & Expr(c.SecondExpression) & " AND " & Expr(c.ThirdExpression) & ")"
            Case TypeOf b Is InPredicate
                Dim c = DirectCast(b, InPredicate)
                Dim dentro As String
                If c.Subquery IsNot Nothing Then
                    dentro = Consulta(c.Subquery.QueryExpression, False)
                Else
                    dentro = Lista(c.Values)
                End If
                Return "(" & Expr(c.Expression) & If(c.NotDefined, " NOT IN (", " IN (") & dentro & "))"
            Case TypeOf b Is ExistsPredicate
                Return "(EXISTS (" & Consulta(DirectCast(b, ExistsPredicate).Subquery.QueryExpression, False) & "))"
            Case TypeOf b Is LikePredicate
                Dim c = DirectCast(b, LikePredicate)
                ' ILIKE gives brackets no special meaning, so SQL Server's LIKE '[ab]%' (text
                ' starting with a or b) matches here only text that starts with the four
                ' characters [ab].
                Dim texto = "(CAST(" & Expr(c.FirstExpression) & " AS text)" & If(c.NotDefined, " NOT ILIKE ", " ILIKE ") & Expr(c.SecondExpression)
                If c.EscapeExpression IsNot Nothing Then texto &= " ESCAPE " & Expr(c.EscapeExpression)
                Return texto & ")"
        End Select
        Throw New ErrorSql("The stand-in does not support the predicate " & b.GetType().Name & ".")
    End Function

    ' ---------------------------------------------------------------- queries

    ''' <summary>A query; ordenPorClave adds ORDER BY the primary key to a plain one-table SELECT (SQL Server's clustered order).</summary>
    Public Function Consulta(q As QueryExpression, ordenPorClave As Boolean) As String
        Dim sb As New StringBuilder()
        Dim limite As String = Nothing
        Select Case True
            Case TypeOf q Is QuerySpecification
                Dim s = DirectCast(q, QuerySpecification)
                sb.Append("SELECT ")
                If s.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
                Dim elementos As New List(Of String)
                For Each el In s.SelectElements
                    elementos.Add(ElementoSelect(el))
                Next
                sb.Append(String.Join(", ", elementos))
                If s.FromClause IsNot Nothing Then sb.Append(" FROM ").Append(Desde(s.FromClause.TableReferences))
                If s.WhereClause IsNot Nothing Then sb.Append(" WHERE ").Append(Bool(s.WhereClause.SearchCondition))
                If s.GroupByClause IsNot Nothing Then
                    Dim grupos As New List(Of String)
                    For Each g In s.GroupByClause.GroupingSpecifications
                        Dim eg = TryCast(g, ExpressionGroupingSpecification)
                        If eg Is Nothing Then Throw New ErrorSql("The stand-in does not support this GROUP BY.")
                        grupos.Add(Expr(eg.Expression))
                    Next
                    sb.Append(" GROUP BY ").Append(String.Join(", ", grupos))
                End If
                If s.HavingClause IsNot Nothing Then sb.Append(" HAVING ").Append(Bool(s.HavingClause.SearchCondition))
                If s.TopRowFilter IsNot Nothing Then
                    If s.TopRowFilter.Percent Then Throw New ErrorSql("The stand-in does not support TOP PERCENT.")
                    ' WITH TIES is not looked at, so TOP 2 WITH TIES gives two rows here, while
                    ' SQL Server adds every further row that ties with the second on the ORDER BY.
                    limite = Expr(s.TopRowFilter.Expression)
                End If
                ' SQL Server guarantees no row order without ORDER BY, so it may return these rows
                ' in another order than the primary key order added here.
                If q.OrderByClause Is Nothing AndAlso ordenPorClave AndAlso s.GroupByClause Is Nothing AndAlso
                   s.UniqueRowFilter <> UniqueRowFilter.Distinct AndAlso s.FromClause IsNot Nothing AndAlso
                   s.FromClause.TableReferences.Count = 1 AndAlso TypeOf s.FromClause.TableReferences(0) Is NamedTableReference Then
                    Dim nt = DirectCast(s.FromClause.TableReferences(0), NamedTableReference)
                    Dim t = _esquema.Tabla(nt.SchemaObject.BaseIdentifier.Value)
                    If t IsNot Nothing AndAlso t.ClavePrimaria.Count > 0 AndAlso SoloColumnas(s) Then
                        Dim prefijo = If(nt.Alias IsNot Nothing, Nombre(nt.Alias), Nombre(nt.SchemaObject.BaseIdentifier)) & "."
                        Dim claves As New List(Of String)
                        For Each k In t.ClavePrimaria
                            claves.Add(prefijo & """" & k.ToLowerInvariant() & """")
                        Next
                        sb.Append(" ORDER BY ").Append(String.Join(", ", claves))
                    End If
                End If
            Case TypeOf q Is BinaryQueryExpression
                Dim b = DirectCast(q, BinaryQueryExpression)
                sb.Append(Operando(b.FirstQueryExpression))
                Select Case b.BinaryQueryExpressionType
                    Case BinaryQueryExpressionType.Union : sb.Append(" UNION ")
                    Case BinaryQueryExpressionType.Except : sb.Append(" EXCEPT ")
                    Case Else : sb.Append(" INTERSECT ")
                End Select
                If b.All Then sb.Append("ALL ")
                sb.Append(Operando(b.SecondQueryExpression))
            Case TypeOf q Is QueryParenthesisExpression
                sb.Append("(").Append(Consulta(DirectCast(q, QueryParenthesisExpression).QueryExpression, False)).Append(")")
            Case Else
                Throw New ErrorSql("The stand-in does not support the query " & q.GetType().Name & ".")
        End Select
        If q.OrderByClause IsNot Nothing Then
            Dim orden As New List(Of String)
            For Each o In q.OrderByClause.OrderByElements
                Dim texto = Expr(o.Expression)
                ' SQL Server sorts NULLs first ascending, last descending.
                If o.SortOrder = SortOrder.Descending Then texto &= " DESC NULLS LAST" Else texto &= " ASC NULLS FIRST"
                orden.Add(texto)
            Next
            sb.Append(" ORDER BY ").Append(String.Join(", ", orden))
        End If
        If q.OffsetClause IsNot Nothing Then
            sb.Append(" OFFSET ").Append(Expr(q.OffsetClause.OffsetExpression)).Append(" ROWS")
            If q.OffsetClause.FetchExpression IsNot Nothing Then sb.Append(" FETCH NEXT ").Append(Expr(q.OffsetClause.FetchExpression)).Append(" ROWS ONLY")
        End If
        If limite IsNot Nothing Then sb.Append(" LIMIT ").Append(limite)
        Return sb.ToString()
    End Function

    ''' <summary>True when the select list has only columns and stars (no aggregate can be hiding in it).</summary>
    Private Shared Function SoloColumnas(s As QuerySpecification) As Boolean
        For Each el In s.SelectElements
            If TypeOf el Is SelectStarExpression Then Continue For
            Dim se = TryCast(el, SelectScalarExpression)
            If se Is Nothing OrElse Not TypeOf se.Expression Is ColumnReferenceExpression Then Return False
        Next
        Return True
    End Function

    Private Function Operando(q As QueryExpression) As String
        ' A branch of UNION with its own ORDER BY or TOP needs parentheses in PostgreSQL.
        Dim s = TryCast(q, QuerySpecification)
        If s IsNot Nothing AndAlso (s.OrderByClause IsNot Nothing OrElse s.TopRowFilter IsNot Nothing) Then Return "(" & Consulta(q, False) & ")"
        Return Consulta(q, False)
    End Function

    Private Function ElementoSelect(el As SelectElement) As String
        Select Case True
            Case TypeOf el Is SelectStarExpression
                Dim s = DirectCast(el, SelectStarExpression)
                If s.Qualifier Is Nothing Then Return "*"
                Return Nombre(s.Qualifier.Identifiers(s.Qualifier.Count - 1)) & ".*"
            Case TypeOf el Is SelectScalarExpression
                Dim s = DirectCast(el, SelectScalarExpression)
                Dim texto = Expr(s.Expression)
                If s.ColumnName IsNot Nothing Then
                    Return texto & " AS """ & s.ColumnName.Value.ToLowerInvariant().Replace("""", """""") & """"
                End If
                If TypeOf s.Expression Is ColumnReferenceExpression Then Return texto
                ' SQL Server leaves such a column without a name.
                Return texto & " AS ""?column?"""
        End Select
        Throw New ErrorSql("The stand-in does not support the select element " & el.GetType().Name & ".")
    End Function

    Public Function Desde(tablas As IList(Of TableReference)) As String
        Dim partes As New List(Of String)
        For Each t In tablas
            partes.Add(Tabla(t))
        Next
        Return String.Join(", ", partes)
    End Function

    Public Function Tabla(t As TableReference) As String
        Select Case True
            Case TypeOf t Is NamedTableReference
                Dim n = DirectCast(t, NamedTableReference)
                Dim texto = NombreTabla(n.SchemaObject)
                If n.Alias IsNot Nothing Then texto &= " AS " & Nombre(n.Alias)
                Return texto
            Case TypeOf t Is QualifiedJoin
                Dim j = DirectCast(t, QualifiedJoin)
                Dim tipo As String
                Select Case j.QualifiedJoinType
                    Case QualifiedJoinType.LeftOuter : tipo = " LEFT JOIN "
                    Case QualifiedJoinType.RightOuter : tipo = " RIGHT JOIN "
                    Case QualifiedJoinType.FullOuter : tipo = " FULL JOIN "
                    Case Else : tipo = " INNER JOIN "
                End Select
                Return Tabla(j.FirstTableReference) & tipo & Segunda(j.SecondTableReference) & " ON " & Bool(j.SearchCondition)
            Case TypeOf t Is UnqualifiedJoin
                Dim j = DirectCast(t, UnqualifiedJoin)
                Select Case j.UnqualifiedJoinType
                    Case UnqualifiedJoinType.CrossJoin : Return Tabla(j.FirstTableReference) & " CROSS JOIN " & Segunda(j.SecondTableReference)
                    Case UnqualifiedJoinType.CrossApply : Return Tabla(j.FirstTableReference) & " CROSS JOIN LATERAL " & Segunda(j.SecondTableReference)
                    Case Else : Return Tabla(j.FirstTableReference) & " LEFT JOIN LATERAL " & Segunda(j.SecondTableReference) & " ON true"
                End Select
            Case TypeOf t Is JoinParenthesisTableReference
                Return "(" & Tabla(DirectCast(t, JoinParenthesisTableReference).Join) & ")"
            Case TypeOf t Is QueryDerivedTable
                Dim d = DirectCast(t, QueryDerivedTable)
                Dim texto = "(" & Consulta(d.QueryExpression, False) & ") AS " & Nombre(d.Alias)
                If d.Columns IsNot Nothing AndAlso d.Columns.Count > 0 Then
                    Dim cols As New List(Of String)
                    For Each c In d.Columns
                        cols.Add(Nombre(c))
                    Next
                    texto &= " (" & String.Join(", ", cols) & ")"
                End If
                Return texto
        End Select
        Throw New ErrorSql("The stand-in does not support the table reference " & t.GetType().Name & ".")
    End Function

    Private Function Segunda(t As TableReference) As String
        If TypeOf t Is JoinTableReference Then Return "(" & Tabla(t) & ")"
        Return Tabla(t)
    End Function

    ' ---------------------------------------------------------------- result metadata

    ''' <summary>Names and T-SQL types of the columns a query returns, as SQL Server names them; Nothing when they can't be told.</summary>
    Public Function Origenes(q As QueryExpression) As List(Of OrigenColumna)
        Select Case True
            Case TypeOf q Is BinaryQueryExpression
                ' Column types come from the first branch only; SQL Server types each UNION column
                ' by the highest-precedence type across all branches, so int in one branch and
                ' decimal in the other gives decimal there.
                Return Origenes(DirectCast(q, BinaryQueryExpression).FirstQueryExpression)
            Case TypeOf q Is QueryParenthesisExpression
                Return Origenes(DirectCast(q, QueryParenthesisExpression).QueryExpression)
            Case TypeOf q Is QuerySpecification
                Dim s = DirectCast(q, QuerySpecification)
                Dim fuentes As New List(Of KeyValuePair(Of String, List(Of OrigenColumna)))
                If s.FromClause IsNot Nothing Then
                    For Each t In s.FromClause.TableReferences
                        If Not ReuneFuentes(t, fuentes) Then fuentes = Nothing : Exit For
                    Next
                End If
                Dim lista As New List(Of OrigenColumna)
                For Each el In s.SelectElements
                    If TypeOf el Is SelectStarExpression Then
                        If fuentes Is Nothing Then Return Nothing
                        Dim st = DirectCast(el, SelectStarExpression)
                        Dim calificador = If(st.Qualifier Is Nothing, Nothing, st.Qualifier.Identifiers(st.Qualifier.Count - 1).Value)
                        For Each f In fuentes
                            If calificador Is Nothing OrElse String.Equals(f.Key, calificador, StringComparison.OrdinalIgnoreCase) Then lista.AddRange(f.Value)
                        Next
                    ElseIf TypeOf el Is SelectScalarExpression Then
                        Dim se = DirectCast(el, SelectScalarExpression)
                        Dim o As New OrigenColumna()
                        Dim origen = OrigenDe(se.Expression, fuentes)
                        If origen IsNot Nothing Then
                            o.Tipo = origen.Tipo : o.Precision = origen.Precision : o.Escala = origen.Escala : o.Nombre = origen.Nombre
                        End If
                        If se.ColumnName IsNot Nothing Then
                            o.Nombre = se.ColumnName.Value
                        ElseIf TypeOf se.Expression Is ColumnReferenceExpression Then
                            Dim c = DirectCast(se.Expression, ColumnReferenceExpression)
                            o.Nombre = c.MultiPartIdentifier.Identifiers(c.MultiPartIdentifier.Count - 1).Value
                        Else
                            o.Nombre = ""
                        End If
                        lista.Add(o)
                    Else
                        Return Nothing
                    End If
                Next
                Return lista
        End Select
        Return Nothing
    End Function

    Private Function ReuneFuentes(t As TableReference, fuentes As List(Of KeyValuePair(Of String, List(Of OrigenColumna)))) As Boolean
        Select Case True
            Case TypeOf t Is NamedTableReference
                Dim n = DirectCast(t, NamedTableReference)
                Dim tabla = _esquema.Tabla(n.SchemaObject.BaseIdentifier.Value)
                If tabla Is Nothing Then Return False
                Dim cols As New List(Of OrigenColumna)
                For Each c In tabla.Columnas
                    cols.Add(New OrigenColumna() With {.Nombre = c.Nombre, .Tipo = c.Tipo, .Precision = c.Precision, .Escala = c.Escala})
                Next
                Dim clave = If(n.Alias IsNot Nothing, n.Alias.Value, n.SchemaObject.BaseIdentifier.Value)
                fuentes.Add(New KeyValuePair(Of String, List(Of OrigenColumna))(clave, cols))
                Return True
            Case TypeOf t Is JoinTableReference
                Dim j = DirectCast(t, JoinTableReference)
                Return ReuneFuentes(j.FirstTableReference, fuentes) AndAlso ReuneFuentes(j.SecondTableReference, fuentes)
            Case TypeOf t Is JoinParenthesisTableReference
                Return ReuneFuentes(DirectCast(t, JoinParenthesisTableReference).Join, fuentes)
            Case TypeOf t Is QueryDerivedTable
                Dim d = DirectCast(t, QueryDerivedTable)
                Dim cols = Origenes(d.QueryExpression)
                If cols Is Nothing Then Return False
                fuentes.Add(New KeyValuePair(Of String, List(Of OrigenColumna))(d.Alias.Value, cols))
                Return True
        End Select
        Return False
    End Function

    Private Function OrigenDe(e As ScalarExpression, fuentes As List(Of KeyValuePair(Of String, List(Of OrigenColumna)))) As OrigenColumna
        Dim tipoForzado As DataTypeReference = Nothing
        If TypeOf e Is ConvertCall Then tipoForzado = DirectCast(e, ConvertCall).DataType
        If TypeOf e Is CastCall Then tipoForzado = DirectCast(e, CastCall).DataType
        If tipoForzado IsNot Nothing Then
            Dim p = ParametrosTipo(tipoForzado)
            Return New OrigenColumna() With {.Tipo = NombreTipoTsql(tipoForzado),
                .Precision = If(p.Count > 0, p(0), 18), .Escala = If(p.Count > 1, p(1), 0)}
        End If
        Dim c = TryCast(e, ColumnReferenceExpression)
        If c Is Nothing OrElse fuentes Is Nothing OrElse c.ColumnType <> ColumnType.Regular Then Return Nothing
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim nombreCol = ids(ids.Count - 1).Value
        Dim calificador = If(ids.Count > 1, ids(ids.Count - 2).Value, Nothing)
        For Each f In fuentes
            If calificador Is Nothing OrElse String.Equals(f.Key, calificador, StringComparison.OrdinalIgnoreCase) Then
                For Each o In f.Value
                    If String.Equals(o.Nombre, nombreCol, StringComparison.OrdinalIgnoreCase) Then Return o
                Next
            End If
        Next
        Return Nothing
    End Function
    ' ---------------------------------------------------------------- DML

    ''' <summary>INSERT; RETURNING the identity column when the table has one (for SCOPE_IDENTITY).</summary>
    Public Function Inserta(i As InsertSpecification, ByRef tabla As TablaTsql, ByRef conIdentidadExplicita As Boolean) As String
        Dim destino = TryCast(i.Target, NamedTableReference)
        If destino Is Nothing Then Throw New ErrorSql("The stand-in only inserts into tables by name.")
        tabla = _esquema.Tabla(destino.SchemaObject.BaseIdentifier.Value)
        Dim identidad = If(tabla Is Nothing, Nothing, tabla.ColumnaIdentidad())
        conIdentidadExplicita = False
        Dim sb As New StringBuilder("INSERT INTO ")
        sb.Append(NombreTabla(destino.SchemaObject))
        If i.Columns IsNot Nothing AndAlso i.Columns.Count > 0 Then
            Dim cols As New List(Of String)
            For Each c In i.Columns
                Dim id = c.MultiPartIdentifier.Identifiers(c.MultiPartIdentifier.Count - 1)
                If identidad IsNot Nothing AndAlso String.Equals(id.Value, identidad.Nombre, StringComparison.OrdinalIgnoreCase) Then conIdentidadExplicita = True
                cols.Add(Nombre(id))
            Next
            sb.Append(" (").Append(String.Join(", ", cols)).Append(")")
        ElseIf identidad IsNot Nothing AndAlso TypeOf i.InsertSource Is ValuesInsertSource AndAlso Not DirectCast(i.InsertSource, ValuesInsertSource).IsDefaultValues Then
            ' Without a column list SQL Server fills every column but the identity one.
            Dim cols As New List(Of String)
            For Each c In tabla.Columnas
                If Not c.Identidad Then cols.Add("""" & c.Nombre.ToLowerInvariant() & """")
            Next
            sb.Append(" (").Append(String.Join(", ", cols)).Append(")")
        End If
        Select Case True
            Case TypeOf i.InsertSource Is ValuesInsertSource
                Dim v = DirectCast(i.InsertSource, ValuesInsertSource)
                If v.IsDefaultValues Then
                    sb.Append(" DEFAULT VALUES")
                Else
                    Dim filas As New List(Of String)
                    For Each r In v.RowValues
                        filas.Add("(" & Lista(r.ColumnValues) & ")")
                    Next
                    sb.Append(" VALUES ").Append(String.Join(", ", filas))
                End If
            Case TypeOf i.InsertSource Is SelectInsertSource
                sb.Append(" ").Append(Consulta(DirectCast(i.InsertSource, SelectInsertSource).Select, False))
            Case Else
                Throw New ErrorSql("The stand-in does not support INSERT ... EXEC.")
        End Select
        If identidad IsNot Nothing Then sb.Append(" RETURNING """).Append(identidad.Nombre.ToLowerInvariant()).Append("""")
        Return sb.ToString()
    End Function

    Private Shared Function Coincide(n As NamedTableReference, nombreDestino As String) As Boolean
        If n.Alias IsNot Nothing AndAlso String.Equals(n.Alias.Value, nombreDestino, StringComparison.OrdinalIgnoreCase) Then Return True
        Return String.Equals(n.SchemaObject.BaseIdentifier.Value, nombreDestino, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Prints t without the target table when the target is its leftmost table (moving that join's ON to condiciones).</summary>
    Private Function QuitaDestino(t As TableReference, nombreDestino As String, ByRef instancia As NamedTableReference, condiciones As List(Of String)) As String
        Select Case True
            Case TypeOf t Is NamedTableReference
                If instancia Is Nothing AndAlso Coincide(DirectCast(t, NamedTableReference), nombreDestino) Then
                    instancia = DirectCast(t, NamedTableReference)
                    Return Nothing
                End If
                Return Tabla(t)
            Case TypeOf t Is QualifiedJoin
                Dim j = DirectCast(t, QualifiedJoin)
                Dim antes = instancia
                Dim izquierda = QuitaDestino(j.FirstTableReference, nombreDestino, instancia, condiciones)
                If antes Is Nothing AndAlso instancia IsNot Nothing Then
                    If izquierda Is Nothing Then
                        If j.QualifiedJoinType <> QualifiedJoinType.Inner Then Throw New ErrorSql("The stand-in can't update through an outer join of the target table.")
                        condiciones.Add(Bool(j.SearchCondition))
                        Return Segunda(j.SecondTableReference)
                    End If
                    Dim tipo = If(j.QualifiedJoinType = QualifiedJoinType.LeftOuter, " LEFT JOIN ", If(j.QualifiedJoinType = QualifiedJoinType.Inner, " INNER JOIN ", If(j.QualifiedJoinType = QualifiedJoinType.RightOuter, " RIGHT JOIN ", " FULL JOIN ")))
                    Return izquierda & tipo & Segunda(j.SecondTableReference) & " ON " & Bool(j.SearchCondition)
                End If
                Return Tabla(t)
            Case TypeOf t Is JoinParenthesisTableReference
                Dim antes = instancia
                Dim interior = QuitaDestino(DirectCast(t, JoinParenthesisTableReference).Join, nombreDestino, instancia, condiciones)
                If antes Is Nothing AndAlso instancia IsNot Nothing Then Return If(interior Is Nothing, Nothing, "(" & interior & ")")
                Return Tabla(t)
        End Select
        Return Tabla(t)
    End Function

    ''' <summary>Target, FROM rest and extra conditions of UPDATE/DELETE ... FROM.</summary>
    Private Sub Destino(objetivo As TableReference, desdeClausula As FromClause, ByRef cabecera As String, ByRef resto As String, condiciones As List(Of String))
        Dim n = TryCast(objetivo, NamedTableReference)
        If n Is Nothing Then Throw New ErrorSql("The stand-in only updates tables by name.")
        Dim nombreDestino = n.SchemaObject.BaseIdentifier.Value
        cabecera = NombreTabla(n.SchemaObject)
        resto = Nothing
        If desdeClausula Is Nothing Then Return
        Dim instancia As NamedTableReference = Nothing
        Dim partes As New List(Of String)
        For Each t In desdeClausula.TableReferences
            Dim texto = QuitaDestino(t, nombreDestino, instancia, condiciones)
            If texto IsNot Nothing Then partes.Add(texto)
        Next
        If instancia IsNot Nothing Then
            cabecera = NombreTabla(instancia.SchemaObject)
            If instancia.Alias IsNot Nothing Then cabecera &= " AS " & Nombre(instancia.Alias)
        End If
        If partes.Count > 0 Then resto = String.Join(", ", partes)
    End Sub

    Public Function Actualiza(u As UpdateSpecification) As String
        If u.TopRowFilter IsNot Nothing OrElse u.OutputClause IsNot Nothing OrElse u.OutputIntoClause IsNot Nothing Then Throw New ErrorSql("The stand-in does not support UPDATE TOP / OUTPUT.")
        Dim condiciones As New List(Of String)
        Dim cabecera As String = Nothing, resto As String = Nothing
        Destino(u.Target, u.FromClause, cabecera, resto, condiciones)
        Dim sets As New List(Of String)
        For Each s In u.SetClauses
            Dim a = TryCast(s, AssignmentSetClause)
            If a Is Nothing OrElse a.Column Is Nothing OrElse a.Variable IsNot Nothing Then Throw New ErrorSql("The stand-in does not support this SET clause.")
            Dim col = Nombre(a.Column.MultiPartIdentifier.Identifiers(a.Column.MultiPartIdentifier.Count - 1))
            Dim valor = Expr(a.NewValue)
            ' Other compound assignments (%=, &=, |=, ^=) match no case and keep their right side
            ' as the plain new value, so SET n %= 3 stores 3 here, while SQL Server stores n % 3.
            Select Case a.AssignmentKind
                Case AssignmentKind.AddEquals : valor = "(" & col & " + " & valor & ")"
                Case AssignmentKind.SubtractEquals : valor = "(" & col & " - " & valor & ")"
                Case AssignmentKind.MultiplyEquals : valor = "(" & col & " * " & valor & ")"
                Case AssignmentKind.DivideEquals : valor = "(" & col & " / " & valor & ")"
            End Select
            sets.Add(col & " = " & valor)
        Next
        Dim sb As New StringBuilder("UPDATE ")
        sb.Append(cabecera).Append(" SET ").Append(String.Join(", ", sets))
        If resto IsNot Nothing Then sb.Append(" FROM ").Append(resto)
        If u.WhereClause IsNot Nothing Then
            If u.WhereClause.SearchCondition Is Nothing Then Throw New ErrorSql("The stand-in does not support WHERE CURRENT OF.")
            condiciones.Add(Bool(u.WhereClause.SearchCondition))
        End If
        If condiciones.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", condiciones))
        Return sb.ToString()
    End Function

    Public Function Borra(d As DeleteSpecification) As String
        If d.TopRowFilter IsNot Nothing OrElse d.OutputClause IsNot Nothing Then Throw New ErrorSql("The stand-in does not support DELETE TOP / OUTPUT.")
        Dim condiciones As New List(Of String)
        Dim cabecera As String = Nothing, resto As String = Nothing
        Destino(d.Target, d.FromClause, cabecera, resto, condiciones)
        Dim sb As New StringBuilder("DELETE FROM ")
        sb.Append(cabecera)
        If resto IsNot Nothing Then sb.Append(" USING ").Append(resto)
        If d.WhereClause IsNot Nothing Then condiciones.Add(Bool(d.WhereClause.SearchCondition))
        If condiciones.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", condiciones))
        Return sb.ToString()
    End Function

    ' ---------------------------------------------------------------- DDL

    ''' <summary>CREATE TABLE as PostgreSQL statements; registra records the table in the schema map.</summary>
    Public Function CreaTabla(c As CreateTableStatement, registra As Boolean) As List(Of String)
        Dim tabla As New TablaTsql() With {.Nombre = c.SchemaObjectName.BaseIdentifier.Value}
        Dim nombreT = NombreTabla(c.SchemaObjectName)
        Dim partes As New List(Of String)
        Dim minutos As New List(Of String)
        For Each col In c.Definition.ColumnDefinitions
            partes.Add(DefineColumna(col, tabla, minutos))
        Next
        ' Only PRIMARY KEY is kept among table constraints; UNIQUE, FOREIGN KEY and CHECK
        ' constraints are left out, so rows that SQL Server would reject are stored here.
        For Each r In c.Definition.TableConstraints
            Dim u = TryCast(r, UniqueConstraintDefinition)
            If u Is Nothing OrElse Not u.IsPrimaryKey Then Continue For
            Dim cols As New List(Of String)
            For Each col In u.Columns
                Dim id = col.Column.MultiPartIdentifier.Identifiers(col.Column.MultiPartIdentifier.Count - 1)
                cols.Add(Nombre(id))
                tabla.ClavePrimaria.Add(id.Value)
            Next
            partes.Add("PRIMARY KEY (" & String.Join(", ", cols) & ")")
        Next
        Dim sentencias As New List(Of String)
        sentencias.Add("CREATE TABLE " & nombreT & " (" & String.Join(", ", partes) & ")")
        sentencias.AddRange(Redondeo(tabla.Nombre, minutos))
        If registra Then _esquema.Tablas(tabla.Nombre) = tabla
        Return sentencias
    End Function

    ''' <summary>smalldatetime keeps whole minutes: a trigger rounds the columns as SQL Server does.</summary>
    Private Shared Function Redondeo(nombreTabla As String, minutos As List(Of String)) As List(Of String)
        Dim sentencias As New List(Of String)
        If minutos.Count = 0 Then Return sentencias
        Dim funcion = """tsql_minutos_" & nombreTabla.ToLowerInvariant() & """"
        Dim cuerpo As New StringBuilder()
        For Each m In minutos
            cuerpo.Append("NEW.""").Append(m.ToLowerInvariant()).Append(""" := date_trunc('minute', NEW.""").Append(m.ToLowerInvariant()).Append(""" + interval '30 seconds'); ")
        Next
        ' Adding 30 seconds and truncating rounds up from 30.000 seconds, while SQL Server rounds
        ' smalldatetime up from 29.999 seconds, so 10:00:29.999 becomes 10:00 here and 10:01
        ' there.
        sentencias.Add("CREATE OR REPLACE FUNCTION " & funcion & "() RETURNS trigger LANGUAGE plpgsql AS $f$ BEGIN " & cuerpo.ToString() & "RETURN NEW; END $f$")
        sentencias.Add("DROP TRIGGER IF EXISTS " & funcion & " ON """ & nombreTabla.ToLowerInvariant() & """")
        sentencias.Add("CREATE TRIGGER " & funcion & " BEFORE INSERT OR UPDATE ON """ & nombreTabla.ToLowerInvariant() & """ FOR EACH ROW EXECUTE FUNCTION " & funcion & "()")
        Return sentencias
    End Function

    Private Function DefineColumna(col As ColumnDefinition, tabla As TablaTsql, minutos As List(Of String)) As String
        If col.ComputedColumnExpression IsNot Nothing Then Throw New ErrorSql("The stand-in does not support computed columns (" & col.ColumnIdentifier.Value & ").")
        Dim p = ParametrosTipo(col.DataType)
        Dim ct As New ColumnaTsql() With {.Nombre = col.ColumnIdentifier.Value, .Tipo = NombreTipoTsql(col.DataType),
            .Precision = If(p.Count > 0, p(0), 0), .Escala = If(p.Count > 1, p(1), 0), .Identidad = col.IdentityOptions IsNot Nothing}
        tabla.Columnas.Add(ct)
        If ct.Tipo = "smalldatetime" Then minutos.Add(ct.Nombre)
        Dim sb As New StringBuilder(Nombre(col.ColumnIdentifier))
        sb.Append(" ").Append(TipoPostgres(col.DataType))
        If col.IdentityOptions IsNot Nothing Then
            ' BY DEFAULT accepts an explicit value in the identity column, while SQL Server
            ' rejects one unless SET IDENTITY_INSERT is ON for the table.
            sb.Append(" GENERATED BY DEFAULT AS IDENTITY")
            Dim io = col.IdentityOptions
            If io.IdentitySeed IsNot Nothing OrElse io.IdentityIncrement IsNot Nothing Then
                sb.Append(" (START WITH ").Append(If(io.IdentitySeed Is Nothing, "1", Expr(io.IdentitySeed)))
                sb.Append(" INCREMENT BY ").Append(If(io.IdentityIncrement Is Nothing, "1", Expr(io.IdentityIncrement))).Append(")")
            End If
        End If
        If col.DefaultConstraint IsNot Nothing Then sb.Append(" DEFAULT ").Append(Expr(col.DefaultConstraint.Expression))
        ' Among column constraints only NULL, NOT NULL, PRIMARY KEY and DEFAULT are printed; a
        ' column's UNIQUE, CHECK or REFERENCES constraint is left out here, though SQL Server
        ' enforces it.
        For Each r In col.Constraints
            Select Case True
                Case TypeOf r Is NullableConstraintDefinition
                    sb.Append(If(DirectCast(r, NullableConstraintDefinition).Nullable, " NULL", " NOT NULL"))
                Case TypeOf r Is UniqueConstraintDefinition AndAlso DirectCast(r, UniqueConstraintDefinition).IsPrimaryKey
                    sb.Append(" PRIMARY KEY")
                    tabla.ClavePrimaria.Add(ct.Nombre)
                Case TypeOf r Is DefaultConstraintDefinition
                    sb.Append(" DEFAULT ").Append(Expr(DirectCast(r, DefaultConstraintDefinition).Expression))
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Shared Function Identificadores(ids As IList(Of Identifier)) As String
        Dim partes As New List(Of String)
        For Each i In ids
            partes.Add(Nombre(i))
        Next
        Return String.Join(", ", partes)
    End Function

    Public Function CreaVista(v As CreateViewStatement, registra As Boolean) As String
        Dim consultaTexto = Consulta(v.SelectStatement.QueryExpression, False)
        Dim texto = "CREATE VIEW " & NombreTabla(v.SchemaObjectName)
        If v.Columns IsNot Nothing AndAlso v.Columns.Count > 0 Then texto &= " (" & Identificadores(v.Columns) & ")"
        texto &= " AS " & consultaTexto
        If registra Then
            Dim tabla As New TablaTsql() With {.Nombre = v.SchemaObjectName.BaseIdentifier.Value, .EsVista = True}
            Dim origen = Origenes(v.SelectStatement.QueryExpression)
            If origen IsNot Nothing Then
                For i = 0 To origen.Count - 1
                    Dim o = origen(i)
                    Dim nombreCol = If(v.Columns IsNot Nothing AndAlso i < v.Columns.Count, v.Columns(i).Value, o.Nombre)
                    tabla.Columnas.Add(New ColumnaTsql() With {.Nombre = nombreCol, .Tipo = o.Tipo, .Precision = o.Precision, .Escala = o.Escala})
                Next
                _esquema.Tablas(tabla.Nombre) = tabla
            End If
        End If
        Return texto
    End Function
End Class
