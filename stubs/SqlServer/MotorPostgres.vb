' Stand-in for SQL Server (not the real product): the engine behind the TDS listener. Each database is a
' PostgreSQL database created from the project's T-SQL schema script, run through the same translator.
Imports Npgsql

Public Class MotorPostgres
    Implements IMotorSql

    Private ReadOnly _cadena As String
    Private ReadOnly _esquemas As New Dictionary(Of String, EsquemaTsql)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>bases: database name → path of its T-SQL schema script. A database that PostgreSQL already has keeps its data.</summary>
    Public Sub New(cadenaPostgres As String, bases As Dictionary(Of String, String))
        _cadena = cadenaPostgres
        For Each par In bases
            PreparaBase(par.Key, par.Value)
        Next
    End Sub

    Public Function AbreSesion(baseDeDatos As String) As ISesionSql Implements IMotorSql.AbreSesion
        Dim esquema As EsquemaTsql = Nothing
        If baseDeDatos Is Nothing OrElse Not _esquemas.TryGetValue(baseDeDatos, esquema) Then
            Throw New ErrorSql("Cannot open database """ & baseDeDatos & """ requested by the login. The login failed.", 4060) With {.Severidad = 11}
        End If
        Return New SesionPostgres(CadenaDe(baseDeDatos), baseDeDatos, esquema)
    End Function

    Private Function CadenaDe(baseDeDatos As String) As String
        Dim b As New NpgsqlConnectionStringBuilder(_cadena)
        b.Database = baseDeDatos.ToLowerInvariant()
        ' SQL Server's us_english: dates month-day-year; GETDATE() in the server's local time.
        b.Options = "-c DateStyle=ISO,MDY"
        ' A zone ID that fails this pattern, such as a Windows ID containing spaces, leaves the
        ' PostgreSQL server's own time zone in force for the session. GETDATE() can then differ
        ' from this host's local time, whereas SQL Server returns the local time of the machine it
        ' runs on.
        If Text.RegularExpressions.Regex.IsMatch(TimeZoneInfo.Local.Id, "^[A-Za-z0-9_/+-]+$") Then b.Timezone = TimeZoneInfo.Local.Id
        Return b.ConnectionString
    End Function

    Private Sub PreparaBase(nombre As String, rutaScript As String)
        Dim esquema As New EsquemaTsql()
        Dim script = IO.File.ReadAllText(rutaScript)
        Dim nombrePg = nombre.ToLowerInvariant()
        Dim existe As Boolean
        Using con As New NpgsqlConnection(_cadena)
            con.Open()
            Using cmd As New NpgsqlCommand("SELECT count(*) FROM pg_database WHERE datname = @n", con)
                cmd.Parameters.AddWithValue("n", nombrePg)
                existe = Convert.ToInt64(cmd.ExecuteScalar()) > 0
            End Using
            If Not existe Then
                Using cmd As New NpgsqlCommand("CREATE DATABASE """ & nombrePg & """ ENCODING 'UTF8' TEMPLATE template0", con)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Using
        If existe Then
            RegistraEsquema(TraductorTsql.Parsea(script), esquema)
            _esquemas(nombre) = esquema
            Return
        End If
        Try
            Using con As New NpgsqlConnection(CadenaDe(nombre))
                con.Open()
                Using cmd As New NpgsqlCommand(FuncionesAuxiliares, con)
                    cmd.ExecuteNonQuery()
                End Using
                ' Npgsql loaded the type list before citext existed.
                con.ReloadTypes()
            End Using
            Using sesion As New SesionPostgres(CadenaDe(nombre), nombre, esquema)
                sesion.Ejecuta(script, Nothing)
            End Using
            _esquemas(nombre) = esquema
        Catch ex As Exception
            ' Leave no half-made database behind: the next start creates it again from the (fixed) script.
            NpgsqlConnection.ClearAllPools()
            Using con As New NpgsqlConnection(_cadena)
                con.Open()
                Using cmd As New NpgsqlCommand("DROP DATABASE IF EXISTS """ & nombrePg & """ WITH (FORCE)", con)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Throw New InvalidOperationException("The schema script " & rutaScript & " of database " & nombre & " failed: " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>Reads the declared tables and views of a script already run, without running it.</summary>
    Private Shared Sub RegistraEsquema(script As Microsoft.SqlServer.TransactSql.ScriptDom.TSqlScript, esquema As EsquemaTsql)
        Dim traductor As New TraductorTsql(esquema, New ContextoVacio())
        For Each lote In script.Batches
            For Each st In lote.Statements
                Registra(st, traductor)
            Next
        Next
    End Sub

    Private Shared Sub Registra(st As Microsoft.SqlServer.TransactSql.ScriptDom.TSqlStatement, traductor As TraductorTsql)
        Select Case True
            Case TypeOf st Is Microsoft.SqlServer.TransactSql.ScriptDom.CreateTableStatement
                traductor.CreaTabla(DirectCast(st, Microsoft.SqlServer.TransactSql.ScriptDom.CreateTableStatement), True)
            Case TypeOf st Is Microsoft.SqlServer.TransactSql.ScriptDom.CreateViewStatement
                traductor.CreaVista(DirectCast(st, Microsoft.SqlServer.TransactSql.ScriptDom.CreateViewStatement), True)
        End Select
    End Sub

    Private Class ContextoVacio
        Implements IContextoTraduccion
        Public Function ValorVariable(nombre As String) As String Implements IContextoTraduccion.ValorVariable
            Return "NULL"
        End Function
        Public Function UltimaIdentidad() As String Implements IContextoTraduccion.UltimaIdentidad
            Return "NULL"
        End Function
        Public Function FilasUltimaSentencia() As String Implements IContextoTraduccion.FilasUltimaSentencia
            Return "0"
        End Function
    End Class

    ''' <summary>Extensions, functions and operators that the translated T-SQL calls, with T-SQL meaning.</summary>
    Private Const FuncionesAuxiliares As String = "
CREATE EXTENSION IF NOT EXISTS citext;
CREATE EXTENSION IF NOT EXISTS pgcrypto;

CREATE OR REPLACE FUNCTION getdate() RETURNS timestamp(3) LANGUAGE sql STABLE AS
$$ SELECT CAST(statement_timestamp() AS timestamp(3)) $$;

-- Units arrive normalised by the translator: yy qq mm dy dd wk dw hh mi ss ms.
CREATE OR REPLACE FUNCTION dateadd(u text, n double precision, d timestamp) RETURNS timestamp(3) LANGUAGE sql IMMUTABLE AS $$
SELECT CASE u
  WHEN 'yy' THEN d + make_interval(years => trunc(n)::int)
  WHEN 'qq' THEN d + make_interval(months => 3 * trunc(n)::int)
  WHEN 'mm' THEN d + make_interval(months => trunc(n)::int)
  WHEN 'wk' THEN d + make_interval(weeks => trunc(n)::int)
  WHEN 'hh' THEN d + make_interval(hours => trunc(n)::int)
  WHEN 'mi' THEN d + make_interval(mins => trunc(n)::int)
  WHEN 'ss' THEN d + make_interval(secs => trunc(n))
  WHEN 'ms' THEN d + make_interval(secs => trunc(n) / 1000.0)
  ELSE d + make_interval(days => trunc(n)::int) END $$;

-- DATEDIFF counts the boundaries crossed, not elapsed time; weeks start on Sunday.
CREATE OR REPLACE FUNCTION datediff(u text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE u
  WHEN 'yy' THEN (extract(year from b) - extract(year from a))::int
  WHEN 'qq' THEN ((extract(year from b) * 4 + extract(quarter from b)) - (extract(year from a) * 4 + extract(quarter from a)))::int
  WHEN 'mm' THEN ((extract(year from b) * 12 + extract(month from b)) - (extract(year from a) * 12 + extract(month from a)))::int
  WHEN 'wk' THEN ((b::date - extract(dow from b)::int) - (a::date - extract(dow from a)::int)) / 7
  WHEN 'hh' THEN (extract(epoch from date_trunc('hour', b) - date_trunc('hour', a)) / 3600)::int
  WHEN 'mi' THEN (extract(epoch from date_trunc('minute', b) - date_trunc('minute', a)) / 60)::int
  WHEN 'ss' THEN (extract(epoch from date_trunc('second', b) - date_trunc('second', a)))::int
  WHEN 'ms' THEN (extract(epoch from date_trunc('milliseconds', b) - date_trunc('milliseconds', a)) * 1000)::int
  ELSE b::date - a::date END $$;

-- DATEPART with @@DATEFIRST 7 (us_english): dw Sunday = 1 ... Saturday = 7.
CREATE OR REPLACE FUNCTION datepart(u text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE u
  WHEN 'yy' THEN extract(year from d)::int
  WHEN 'qq' THEN extract(quarter from d)::int
  WHEN 'mm' THEN extract(month from d)::int
  WHEN 'dy' THEN extract(doy from d)::int
  WHEN 'dd' THEN extract(day from d)::int
  WHEN 'wk' THEN ((extract(doy from d)::int - 1 + extract(dow from date_trunc('year', d))::int) / 7) + 1
  WHEN 'dw' THEN extract(dow from d)::int + 1
  WHEN 'hh' THEN extract(hour from d)::int
  WHEN 'mi' THEN extract(minute from d)::int
  WHEN 'ss' THEN floor(extract(second from d))::int
  ELSE floor(extract(milliseconds from d))::int % 1000 END $$;

CREATE OR REPLACE FUNCTION len(s text) RETURNS integer LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT length(rtrim(s, ' ')) $$;

CREATE OR REPLACE FUNCTION charindex(buscado text, texto text) RETURNS integer LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT strpos(lower(texto), lower(buscado)) $$;

CREATE OR REPLACE FUNCTION charindex(buscado text, texto text, inicio integer) RETURNS integer LANGUAGE sql IMMUTABLE STRICT AS $$
SELECT CASE WHEN inicio <= 1 THEN strpos(lower(texto), lower(buscado))
            WHEN strpos(lower(substr(texto, inicio)), lower(buscado)) = 0 THEN 0
            ELSE strpos(lower(substr(texto, inicio)), lower(buscado)) + inicio - 1 END $$;

-- NULL when the table or the column does not exist; otherwise a length in bytes (-1 for unbounded).
CREATE OR REPLACE FUNCTION col_length(tabla text, columna text) RETURNS integer LANGUAGE sql STABLE AS $$
SELECT CASE WHEN a.attlen > 0 THEN a.attlen::int WHEN a.atttypmod > 4 THEN a.atttypmod - 4 ELSE -1 END
FROM pg_attribute a
WHERE a.attrelid = to_regclass(lower(replace(replace(regexp_replace(tabla, '^(\[?dbo\]?\.)', '', 'i'), '[', ''), ']', '')))
  AND a.attname = lower(replace(replace(columna, '[', ''), ']', '')) AND a.attnum > 0 AND NOT a.attisdropped $$;

CREATE OR REPLACE FUNCTION round(x double precision, n integer) RETURNS double precision LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT round(x::numeric, n)::double precision $$;
CREATE OR REPLACE FUNCTION round(x numeric, n integer, f integer) RETURNS numeric LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT CASE WHEN f = 0 THEN round(x, n) ELSE trunc(x, n) END $$;
CREATE OR REPLACE FUNCTION round(x double precision, n integer, f integer) RETURNS double precision LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT CASE WHEN f = 0 THEN round(x::numeric, n) ELSE trunc(x::numeric, n) END::double precision $$;

CREATE OR REPLACE FUNCTION encryptbypassphrase(frase text, dato text) RETURNS bytea LANGUAGE sql STRICT AS
$$ SELECT pgp_sym_encrypt_bytea(convert_to(dato, 'UTF8'), frase) $$;
CREATE OR REPLACE FUNCTION encryptbypassphrase(frase text, dato bytea) RETURNS bytea LANGUAGE sql STRICT AS
$$ SELECT pgp_sym_encrypt_bytea(dato, frase) $$;
-- A wrong phrase gives NULL, as on SQL Server.
CREATE OR REPLACE FUNCTION decryptbypassphrase(frase text, dato bytea) RETURNS bytea LANGUAGE plpgsql STRICT AS $$
BEGIN
  RETURN pgp_sym_decrypt_bytea(dato, frase);
EXCEPTION WHEN others THEN
  RETURN NULL;
END $$;

-- '+' between strings concatenates; NULL + 'x' is NULL (CONCAT_NULL_YIELDS_NULL).
CREATE OR REPLACE FUNCTION tsql_concatena(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT a || b $$;
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql_concatena);
CREATE OR REPLACE FUNCTION tsql_concatena(a citext, b citext) RETURNS citext LANGUAGE sql IMMUTABLE STRICT AS
$$ SELECT CAST(a::text || b::text AS citext) $$;
CREATE OPERATOR + (LEFTARG = citext, RIGHTARG = citext, FUNCTION = tsql_concatena);
"
End Class
