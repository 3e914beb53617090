Imports System.Data.SqlClient

Namespace BLL
''' <summary>
''' Plain field holder for one order line of a table. Nothing is validated, and unset fields stay 0,
''' Nothing or DateTime.MinValue.
''' </summary>
Public Class ComandaDeUnaMesa
    Public IdMesa As Integer     ' Int NOT NULL,
    Public IdComanda As Integer   ' Int NOT NULL,
    Public NumComanda As Integer    ' RELACION AL NumCheque de Cheques
    Public IdProducto As Integer
    ''' <summary>
    ''' Amounts are Double, not Decimal, so money sums can pick up binary rounding.
    ''' </summary>
    Public Cantidad As Double
    Public Precio As Double
    Public Monto As Double
    Public IVA As Double
    Public Descuento As Double
    Public IdEmpleado As Integer
    Public QueHizo As Integer
    Public AQueHora As DateTime
    Public Modificadores As String
    Public CodigosModificadores As String
    Public Tiempo As Integer
    Public Persona As Integer
    Public Enviada As DateTime
    Public Servida As DateTime
    Public IEPS As Double    ' 28 Apr 2018
    Public EsPaquete As Boolean
    Public IdComandaPaquete As Integer
    Public NombreProducto As String
End Class

''' <summary>
''' Summary of one table's check. The column comments give the database type and nullability each
''' field mirrors, with the same Double rounding for money fields.
''' </summary>
Public Class UnaMesayComandasConRelaciones
    Public IdMesa As Integer     ' Int NOT NULL,
    Public NumCheque As Integer   ' Int NOT NULL,
    Public FechaDelDia As DateTime   ' DateTime null
    Public Mesa As String      ' Varchar(500) null
    Public FechaHora As DateTime  ' Datetime null   --> Fecha de Salida
    Public Personas As Integer    ' Int NOT NULL    ' Num de Personas
    Public IdEmpleado As Integer   ' Int NOT NULL,
    Public Total As Double     ' Money NOT NULL,
    Public Descuento As Double    ' Money NOT NULL,
    Public IVA As Double      ' Money NOT NULL,
    Public Propina As Double    ' Money NOT NULL,
    Public StatusMesa As Integer    ' Int NOT NULL,
    Public NumFactura As Integer   ' Int NOT NULL,
    Public VieneDel As Integer    ' TinyInt NOT NULL
    Public IdCaja As Integer    ' TinyInt NOT NULL
    Public IdCajero As Integer    ' TinyInt NOT NULL
    Public IdDescuento As Integer    ' Integer NOT NULL
    Public IdCliente As Integer    ' Integer NOT NULL
    Public CambioAMesa As Integer    ' Integer NOT NULL
    Public HoraPago As DateTime    ' DateTime  Null
    Public QuienAutoriza As Integer    ' Integer Null
    Public IEPS As Double      ' 28 Apr 2018
    Public IdPrecioEspecial As Integer   ' 09 May 2018
    Public NombreEmpleado As String

End Class
End Namespace
