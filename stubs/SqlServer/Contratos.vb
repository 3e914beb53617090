' Stand-in for SQL Server (not the real product): the contract between the TDS listener
' (ServidorTds.vb, what Mono's SqlClient talks to) and the engine that runs T-SQL on PostgreSQL.

''' <summary>SQL Server type a result column or a parameter travels as.</summary>
Public Enum TipoSql
    Int
    BigInt
    SmallInt
    TinyInt
    Bit
    Money
    [Decimal]
    Float
    DateTime
    NVarChar
    VarBinary
End Enum

Public Class ColumnaSql
    Public Nombre As String
    Public Tipo As TipoSql
    Public Precision As Byte = 38
    Public Escala As Byte = 10
End Class

''' <summary>What one statement of a batch gives back: a row set (Columnas not Nothing) and/or a count.</summary>
Public Class ResultadoSql
    ''' <summary>Nothing when the statement returns no row set.</summary>
    Public Columnas As List(Of ColumnaSql)
    ''' <summary>Values: Integer, Long, Short, Byte, Boolean, Decimal, Double, DateTime, String, Byte() or DBNull.Value.</summary>
    Public Filas As New List(Of Object())
    ''' <summary>Rows returned or affected, for the DONE token; -1 when the statement has no count (DECLARE, SET, IF...).</summary>
    Public FilasAfectadas As Integer = -1
End Class

Public Class ParametroSql
    ''' <summary>With the leading @.</summary>
    Public Nombre As String
    ''' <summary>DBNull.Value for NULL.</summary>
    Public Valor As Object
    Public Tipo As TipoSql
End Class

''' <summary>A SQL error; the listener sends it as an ERROR token so the client raises SqlException.</summary>
Public Class ErrorSql
    Inherits Exception
    Public Numero As Integer = 50000
    Public Severidad As Byte = 16
    ''' <summary>Results of the statements of the batch that ran before the error.</summary>
    Public Resultados As New List(Of ResultadoSql)
    Public Sub New(mensaje As String, Optional numero As Integer = 50000)
        MyBase.New(mensaje)
        Me.Numero = numero
    End Sub
End Class

''' <summary>One client connection: its database.</summary>
Public Interface ISesionSql
    Inherits IDisposable
    ReadOnly Property BaseDeDatos As String
    ''' <summary>Runs a batch (or the statement of an sp_executesql call with its parameters); one ResultadoSql per statement that the client sees a DONE for.</summary>
    Function Ejecuta(sql As String, parametros As IList(Of ParametroSql)) As List(Of ResultadoSql)
End Interface

Public Interface IMotorSql
    ''' <summary>Opens a session on a database created at start; ErrorSql (4060) when there is no such database.</summary>
    Function AbreSesion(baseDeDatos As String) As ISesionSql
End Interface
