' Holds one station's settings as plain properties: its id, description, IdCaja, the Mesas and
' IdEstacionMesa strings, and the printer name used for cheques. Nothing here reads or writes a
' database; callers fill it through the full constructor or the setters.
Namespace BLL
Public Class Estaciones
    Private _IdEstacion As Integer = 0
    Private _Descripcion As String = ""
    Private _IdCaja As Integer = 0
    Private _Mesas As String = ""
    Private _IdEstacionMesa As String = ""
    Private _ImpresoraCheques As String


    ''' <summary>
    ''' Sets every field to zero or the empty string except _ImpresoraCheques, which stays Nothing
    ''' until its property is set.
    ''' </summary>
    Public Sub New()
        _IdEstacion = 0
        _Descripcion = ""
        _IdCaja = 0
        _Mesas = ""
        _IdEstacionMesa = ""
    End Sub

    ''' <summary>
    ''' IdCaja arrives as a String and is converted with CType, so "3" becomes 3, while empty or
    ''' non-numeric text raises InvalidCastException and no object is built.
    ''' </summary>
    Public Sub New(ByVal IdEstacion As Integer, ByVal Descripcion As String, ByVal IdCaja As String, ByVal Mesas As String, ByVal IdEstacionMesa As String, ByVal ImpresoraCheques As String)
        _IdEstacion = IdEstacion
        _Descripcion = Descripcion
        _IdCaja = CType(IdCaja, Integer)
        _Mesas = Mesas
        _IdEstacionMesa = IdEstacionMesa
        _ImpresoraCheques = ImpresoraCheques
    End Sub

    Public Property IdEstacion() As Integer
        Get
            IdEstacion = _IdEstacion
        End Get
        Set(ByVal value As Integer)
            _IdEstacion = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Descripcion = _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property

    Public Property IdCaja() As Integer
        Get
            Return _IdCaja
        End Get
        Set(ByVal value As Integer)
            _IdCaja = value
        End Set
    End Property

    Public Property Mesas() As String
        Get
            Return _Mesas
        End Get
        Set(ByVal value As String)
            _Mesas = value
        End Set
    End Property


    Public Property IdEstacionMesa() As String
        Get
            Return _IdEstacionMesa
        End Get
        Set(ByVal value As String)
            _IdEstacionMesa = value
        End Set
    End Property

    Public Property ImpresoraCheques() As String
        Get
            Return _ImpresoraCheques
        End Get
        Set(ByVal value As String)
            _ImpresoraCheques = value
        End Set
    End Property


End Class
End Namespace
