Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

''' <summary>
''' Exposes the point-of-sale business layer as a SOAP web service, with one web method per
''' operation: catalogue reads, cash register and station setup, opening, editing and closing
''' tables, order lines, discounts, tips, payments, check printing and room charges. Every method
''' creates a new BLL (or ZaviaClass) object, forwards its arguments unchanged, and returns the
''' result as is, so no state is kept in this class between requests. None of the methods catches
''' exceptions, so a failure in the business layer reaches the SOAP client as a fault. The two
''' nested classes, PagosDeUnaMesa and Paquete, are the message shapes for payments and package
''' lines. Because the binding claims Basic Profile 1.1 conformance, each web method name has to
''' stay unique; ASMX would reject overloads.
''' </summary>
<System.Web.Services.WebService(Namespace:="webservices.cyravan.com.mx")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ToolboxItem(False)> _
Public Class CyravanLocalWS
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Takes no argument, so the result depends only on what BLL.Generales.EstaAutorizadaLaCaja
    ''' works out for itself, not on anything the client sends.
    ''' </summary>
    <WebMethod()> _
    Public Function CajaAutorizada() As BLL.Generales.Caja
        Dim General As New BLL.Generales
        Dim LaCaja As BLL.Generales.Caja
        LaCaja = General.EstaAutorizadaLaCaja
        Return LaCaja
    End Function
    ''' <summary>
    ''' Returns the list from BLL.Generales.TraeCajas unchanged; on the wire a List(Of T) is
    ''' serialized as a SOAP array of its items.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeCajas() As List(Of BLL.Generales.Caja)
        Dim General As New BLL.Generales
        Dim Cajas As List(Of BLL.Generales.Caja)
        Cajas = General.TraeCajas
        Return Cajas
    End Function
    ''' <summary>
    ''' Returns the reason catalogue from BLL.Generales. The IdMotivo arguments taken by
    ''' EliminaMesa, MeteDescuento, ModificaProducto and BorraProducto are forwarded without being
    ''' checked against this list here.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeMotivos() As List(Of BLL.Generales.SMotivos)
        Dim General As New BLL.Generales
        Dim Motivos As List(Of BLL.Generales.SMotivos)
        Motivos = General.TraeMotivos
        Return Motivos
    End Function
    ''' <summary>
    ''' Reads the employee list through a throwaway BLL.Empleados instance that is used only to call
    ''' ListaDeEmpleados.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeEmpleados() As List(Of BLL.Empleados)
        Dim EsteEmpleado As New BLL.Empleados
        Dim Empleados As List(Of BLL.Empleados)
        Empleados = EsteEmpleado.ListaDeEmpleados
        Return Empleados
    End Function
    ''' <summary>
    ''' The family string goes to ListaDeGrupos without validation, so an empty or missing value
    ''' reaches the business layer as is.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeGrupos(ByVal EstaFamilia As String) As List(Of BLL.Grupos)
        Dim ElGrupo As New BLL.Grupos
        Dim Grupos As List(Of BLL.Grupos)
        Grupos = ElGrupo.ListaDeGrupos(EstaFamilia)
        Return Grupos
    End Function
    ''' <summary>
    ''' Forms of payment come from BLL.FormasDePago.ListaDeFPago.
    ''' </summary>
    <WebMethod()> _
        Public Function TraeFormasDePago() As List(Of BLL.FormasDePago)
        Dim LasFormas As New BLL.FormasDePago
        Dim FormasDePago As List(Of BLL.FormasDePago)
        FormasDePago = LasFormas.ListaDeFPago
        Return FormasDePago
    End Function
    ''' <summary>
    ''' Returns every parameter row that BLL.Parametros.ListaDeParametros gives back.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeParametros() As List(Of BLL.Parametros)
        Dim LosParametros As New BLL.Parametros
        Dim Parametros As List(Of BLL.Parametros)
        Parametros = LosParametros.ListaDeParametros
        Return Parametros
    End Function
    ''' <summary>
    ''' ElPermiso(IdEmpleado) calls an instance with an argument, which Visual Basic resolves to the
    ''' parameterized default property of BLL.Permisos, keyed here by employee id.
    ''' </summary>
    <WebMethod()> _
    Public Function TraePermisos(ByVal IdEmpleado As Integer) As List(Of BLL.Permisos)
        Dim ElPermiso As New BLL.Permisos
        Dim Permisos As List(Of BLL.Permisos)
        Permisos = ElPermiso(IdEmpleado)
        Return Permisos
    End Function
    ''' <summary>
    ''' Client list from BLL.Clientes.ListaDeClientes, returned unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeClientes() As List(Of BLL.Clientes)
        Dim EsteCliente As New BLL.Clientes
        Dim Clientes As List(Of BLL.Clientes)
        Clientes = EsteCliente.ListaDeClientes
        Return Clientes
    End Function
    ''' <summary>
    ''' The thirteen arguments are forwarded by position in the same order. All but IdCliente are
    ''' strings, so if the order changes on one side only, values are swapped silently with no type
    ''' error. The response string from the business layer is returned untouched.
    ''' </summary>
    <WebMethod()> _
    Public Function EditaCliente(ByVal IdCliente As Integer, ByVal Nombre As String, ByVal Apellidos As String, ByVal Telefono As String, ByVal Calle As String, ByVal Numero As String, ByVal NumeroInterior As String, ByVal EntreCalle1 As String, ByVal EntreCalle2 As String, ByVal Colonia As String, ByVal CP As String, ByVal Email As String, ByVal Observaciones As String) As String
        Dim EsteCliente As New BLL.Clientes
        Dim Respuesta As String = ""
        Respuesta = EsteCliente.EditaCliente(IdCliente, Nombre, Apellidos, Telefono, Calle, Numero, NumeroInterior, EntreCalle1, EntreCalle2, Colonia, CP, Email, Observaciones)
        Return Respuesta
    End Function
    ''' <summary>
    ''' Uses the default property of BLL.Productos indexed by the subgroup code string.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeProductos(ByVal CodigoSubGrupo As String) As List(Of BLL.Productos)
        Dim ElProducto As New BLL.Productos
        Dim Productos As List(Of BLL.Productos)
        Productos = ElProducto(CodigoSubGrupo)
        Return Productos
    End Function

    ''' <summary>
    ''' Lists the items of the package with id IdPaquete, using the sProductosDeUnPaquete structure
    ''' rather than the full Productos type.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeProductosDeUnPaquete(ByVal IdPaquete As Integer) As List(Of BLL.Productos.sProductosDeUnPaquete)
        Dim ElProducto As New BLL.Productos
        Dim Productos As List(Of BLL.Productos.sProductosDeUnPaquete)
        Productos = ElProducto.ProductosDeUnPaquete(IdPaquete)
        Return Productos
    End Function
    ''' <summary>
    ''' The special-price id arrives as a string so that a blank or non-numeric value from the
    ''' client becomes 0 instead of a deserialization fault.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeProductosySubGrupos(ByVal strIdPrecioEspecial As String) As System.Collections.Generic.List(Of BLL.Productos)
        Dim ElProducto As New BLL.Productos
        Dim Productos As New List(Of BLL.Productos)
        Dim IdPrecioEspecial As Integer = 0
        ' With a numeric string the implicit conversion to Integer rounds: "12" gives 12, "12.7"
        ' gives 13, "2.5" gives 2 (banker's rounding). For "abc", "" or Nothing, IsNumeric is
        ' False and the id stays 0.
        If IsNumeric(strIdPrecioEspecial) Then
            IdPrecioEspecial = strIdPrecioEspecial
        End If
        Productos = ElProducto.ListaDeProductosySubGrupos(IdPrecioEspecial)
        Return Productos
    End Function
    ''' <summary>
    ''' Makes the same default-property call as TraeProductos, so both methods return the same list
    ''' for the same subgroup code.
    ''' </summary>
    <WebMethod()> _
        Public Function TraeProductosDeUnSubGrupo(ByVal CodigoSubGrupo As String) As List(Of BLL.Productos)
        Dim ElProducto As New BLL.Productos
        Dim Productos As List(Of BLL.Productos)
        Productos = ElProducto(CodigoSubGrupo)
        Return Productos
    End Function
    ''' <summary>
    ''' Returns only the special-price entries, typed as sPreciosEspeciales.
    ''' </summary>
    <WebMethod()> _
      Public Function TraeSoloPreciosEspeciales() As List(Of BLL.Productos.sPreciosEspeciales)
        Dim ElProducto As New BLL.Productos
        Dim Productos As List(Of BLL.Productos.sPreciosEspeciales)
        Productos = ElProducto.TraeSoloPreciosEspeciales
        Return Productos
    End Function
    ''' <summary>
    ''' The catalogue of special prices, typed separately as sPreciosEspecialesCatalogo.
    ''' </summary>
    <WebMethod()> _
          Public Function TraeCatalogoDePreciosEspeciales() As List(Of BLL.Productos.sPreciosEspecialesCatalogo)
        Dim ElProducto As New BLL.Productos
        Dim PreciosEspeciales As List(Of BLL.Productos.sPreciosEspecialesCatalogo)
        PreciosEspeciales = ElProducto.TraeCatalogoDePreciosEspeciales
        Return PreciosEspeciales
    End Function
    ''' <summary>
    ''' Discount catalogue from BLL.Descuentos.TraeDescuentos.
    ''' </summary>
    <WebMethod()> _
              Public Function TraeDescuentos() As List(Of BLL.Descuentos)
        Dim LosDescuentos As List(Of BLL.Descuentos)
        Dim ElDescuento As New BLL.Descuentos
        LosDescuentos = ElDescuento.TraeDescuentos
        Return LosDescuentos
    End Function
    ''' <summary>
    ''' Printer names come back as plain strings from BLL.Comandas.VeImpresoras, with no station
    ''' information attached.
    ''' </summary>
    <WebMethod()> _
        Public Function Impresoras() As List(Of String)
        Dim LaComanda As New BLL.Comandas
        Dim ListaImpresoras As List(Of String)
        ListaImpresoras = LaComanda.VeImpresoras
        Return ListaImpresoras
    End Function
    ''' <summary>
    ''' Returns the business layer's list directly, without a local variable.
    ''' </summary>
    <WebMethod()> _
        Public Function ImpresorasDeUnaEstacion(ByVal IdEstacion As Integer) As List(Of BLL.Generales.ImpresorasPorEstacion)
        Dim GeneralImpresora As New BLL.Generales
        Return GeneralImpresora.TraeImpresorasDeUnaEstacion(IdEstacion)
    End Function
    ''' <summary>
    ''' ImprimeComandaMaestra is taken as a string, not a Boolean, and is forwarded with the copy
    ''' count exactly as received.
    ''' </summary>
    <WebMethod()> _
          Public Function ActualizaLaImpresoraDeUnaEstacion(ByVal IdImpresora As Integer, ByVal IdEstacion As Integer, ByVal NombreImpresora As String, ByVal ImprimeComandaMaestra As String, ByVal Copias As Integer) As String
        Dim GeneralImpresora As New BLL.Generales
        Return GeneralImpresora.ActualizaImpresoraDeUnaEstacion(IdImpresora, IdEstacion, NombreImpresora, ImprimeComandaMaestra, Copias)
    End Function
        ''' <summary>
        ''' Takes the table by its name string, not its numeric id, and returns the station number.
        ''' </summary>
        <WebMethod()> _
        Public Function LeeEstacionDeUnaMesa(ByVal Mesa As String) As Integer
        Dim LaMesa As New BLL.Mesas
        ' This local string is passed as the second argument only. The web method returns just the
        ' integer, so the client never receives Impresora.
        Dim Impresora As String = ""
        Return LaMesa.TraeEstacionDeUnaMesa(Mesa, Impresora)
    End Function
    ''' <summary>
    ''' Although stations are read through BLL.Mesas, the items are of type BLL.Estaciones.
    ''' </summary>
    <WebMethod()> _
      Public Function TraeEstaciones() As List(Of BLL.Estaciones)
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.TraeEstaciones
    End Function
        ''' <summary>
        ''' The single argument, named esteIdMesa, is forwarded as is to TraeCajaDeEstacion, and the
        ''' integer result is returned.
        ''' </summary>
        <WebMethod()> _
        Public Function TraeCajaDeEstacion(ByVal esteIdMesa As Integer) As Integer
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.TraeCajaDeEstacion(esteIdMesa)
    End Function


    ''' <summary>
    ''' Returns whatever integer BLL.Mesas.SiguienteEstacion produces; this class neither reserves
    ''' nor stores it.
    ''' </summary>
    <WebMethod()> _
      Public Function SiguienteEstacion() As Integer
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.SiguienteEstacion
    End Function

    ''' <summary>
    ''' esAlta and esBaja are integers rather than Booleans. Both are forwarded together, so the
    ''' meaning of each combination is decided entirely in BLL.Mesas.
    ''' </summary>
    <WebMethod()> _
Public Function ActualizaEstacion(ByVal esAlta As Integer, ByVal esBaja As Integer, ByVal idEstacion As Integer, ByVal descripcion As String, ByVal idCaja As Integer, ByVal impresoraCheques As String) As BLL.Mesas.RespuestaEstaciones
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.ActualizaEstacion(esAlta, esBaja, idEstacion, descripcion, idCaja, impresoraCheques)
    End Function

    ''' <summary>
    ''' Changes the station assignment of the table named mesa. The esBaja flag and idEstacionMesa
    ''' are forwarded as received.
    ''' </summary>
    <WebMethod()> _
    Public Function ActualizaEstacionMesa(ByVal esBaja As Integer, ByVal idEstacion As Integer, ByVal mesa As String, ByVal idEstacionMesa As Integer) As BLL.Mesas.RespuestaEstaciones
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.ActualizaEstacionMesa(esBaja, idEstacion, mesa, idEstacionMesa)
    End Function

    ''' <summary>
    ''' Lists products with their modifiers, using the structure that carries maximum and minimum
    ''' counts.
    ''' </summary>
    <WebMethod()> _
    Public Function TraeProductosConModificadores() As List(Of BLL.Modificadores.SModificadoresConMaxMin)
        Dim LosModificadores As New BLL.Modificadores
        Return LosModificadores.ProductosConModificadores
    End Function
    ''' <summary>
    ''' Active tables are looked up for the given employee id.
    ''' </summary>
    <WebMethod()> _
        Public Function TraeMesasActivas(ByVal IdEmpleado As Integer) As List(Of BLL.Mesas)
        Dim LaMesa As New BLL.Mesas
        Dim Mesas As List(Of BLL.Mesas)
        Mesas = LaMesa.ListaDeMesas(IdEmpleado)
        Return Mesas
    End Function
    ''' <summary>
    ''' Reads one table as the SMesa structure. Its status and check number are the kind of values
    ''' the editing methods below take back.
    ''' </summary>
    <WebMethod()> _
        Public Function TraeUnaMesa(ByVal IdMesa As Integer) As BLL.Mesas.SMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.LeeUnaMesa(IdMesa)
    End Function
    ''' <summary>
    ''' Opens a table by name. Here IdPrecioEspecial is a plain Integer, unlike the string taken by
    ''' TraeProductosySubGrupos.
    ''' </summary>
    <WebMethod()> _
    Public Function NuevaMesa(ByVal Mesa As String, ByVal Personas As Integer, ByVal IdEmpleado As Integer, ByVal IdCliente As Integer, ByVal IdPrecioEspecial As Integer) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.NuevaMesa(Mesa, Personas, IdEmpleado, IdCliente, IdPrecioEspecial)
    End Function
    ''' <summary>
    ''' Like the other table-changing methods below, it takes IdMesa together with StatusMesa and
    ''' NumCheque as held by the client and passes all three to BLL.Mesas.
    ''' </summary>
    <WebMethod()> _
    Public Function EditaMesa(ByVal Personas As Integer, ByVal IdEmpleado As Integer, ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.EditaMesa(Personas, IdEmpleado, IdMesa, StatusMesa, NumCheque)
    End Function
    ''' <summary>
    ''' PorPersona is forwarded with the table triple to CierraMesa. Its effect is decided in the
    ''' business layer.
    ''' </summary>
    <WebMethod()> _
    Public Function CierraMesa(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal PorPersona As Boolean) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.CierraMesa(IdMesa, StatusMesa, NumCheque, PorPersona)
    End Function
    ''' <summary>
    ''' Moving a table needs both triples, origin and destination, plus the employee, seven values
    ''' in the order BLL.Mesas.CambiaMesa expects.
    ''' </summary>
    <WebMethod()> _
    Public Function CambiaMesa(ByVal IdMesaOrigen As Integer, ByVal StatusMesaOrigen As Integer, ByVal NumChequeOrigen As Integer, ByVal IdMesaDestino As Integer, ByVal StatusMesaDestino As Integer, ByVal NumChequeDestino As Integer, ByVal IdEmpleado As Integer) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.CambiaMesa(IdMesaOrigen, StatusMesaOrigen, NumChequeOrigen, IdMesaDestino, StatusMesaDestino, NumChequeDestino, IdEmpleado)
    End Function

    ''' <summary>
    ''' Deletion carries a reason id and the employee id alongside the table triple.
    ''' </summary>
    <WebMethod()> _
    Public Function EliminaMesa(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdMotivo As Integer, ByVal IdEmpleado As Integer) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.EliminaMesa(IdMesa, StatusMesa, NumCheque, IdMotivo, IdEmpleado)
    End Function
    ''' <summary>
    ''' Returns the table status as a bare integer, with no RespuestaMesa wrapper.
    ''' </summary>
    <WebMethod()> _
          Public Function ChecaStatusDeUnaMesa(ByVal IdMesa As Integer) As Integer
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.ChecaStatusDeUnaMesa(IdMesa)
    End Function

        ''' <summary>
        ''' Tipo and the Double Descuento are passed unchanged. How the amount is read for each Tipo
        ''' is decided by BLL.Mesas.MeteDescuento.
        ''' </summary>
        <WebMethod()> _
          Public Function MeteDescuento(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdDescuento As Integer, ByVal Tipo As Integer, ByVal Descuento As Double, ByVal IdMotivo As Integer, ByVal IdEmpleado As Integer) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.MeteDescuento(IdMesa, StatusMesa, NumCheque, IdDescuento, Tipo, Descuento, IdMotivo, IdEmpleado)
    End Function

    ''' <summary>
    ''' The tip is sent as porcentajePropina, a Double, and forwarded without range checks.
    ''' </summary>
    <WebMethod()> _
        Public Function MetePropina(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal porcentajePropina As Double) As BLL.Mesas.RespuestaMesa
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.MetePropina(IdMesa, StatusMesa, NumCheque, porcentajePropina)
    End Function

    ''' <summary>
    ''' Delivery and takeaway table names come from the same BLL method. The two web methods differ
    ''' only in the integer literal passed, 7 here and 12 below.
    ''' </summary>
    <WebMethod()> _
              Public Function SiguienteMesaADomicilio() As String
        Dim General As New BLL.Generales
        Dim Mesa As String = ""
        Mesa = General.SiguienteMesaADomicilioOParaLlevar(7)
        Return Mesa
    End Function

    ''' <summary>
    ''' Same call as SiguienteMesaADomicilio, with 12 as the argument.
    ''' </summary>
    <WebMethod()> _
      Public Function SiguienteMesaParaLlevar() As String
        Dim General As New BLL.Generales
        Dim Mesa As String = ""
        Mesa = General.SiguienteMesaADomicilioOParaLlevar(12)
        Return Mesa
    End Function

    ''' <summary>
    ''' Assigning to the function name sets the return value, so the HTML string from ChequeEnHTML
    ''' is what the client receives. Only IdMesa and PorPersona are passed on.
    ''' </summary>
    <WebMethod()> _
Public Function ImpresionCheque(ByVal IdMesa As Integer, ByVal formatoCheque As String, ByVal PorPersona As Boolean, ByVal moneda As String) As String
        Dim LaMesa As New BLL.Mesas
        ImpresionCheque = LaMesa.ChequeEnHTML(IdMesa, PorPersona)
    End Function

    ''' <summary>
    ''' Returns the string produced by ChequeEnPDF for the table, split by person when PorPersona is
    ''' set.
    ''' </summary>
    <WebMethod()> _
Public Function ImpresionChequePDF(ByVal IdMesa As Integer, ByVal formatoCheque As String, ByVal PorPersona As Boolean, ByVal moneda As String) As String
        Dim LaMesa As New BLL.Mesas
        ImpresionChequePDF = LaMesa.ChequeEnPDF(IdMesa, PorPersona)
    End Function

    ''' <summary>
    ''' Same pattern as the PDF variant, using ChequeEnPNG.
    ''' </summary>
    <WebMethod()> _
Public Function ImpresionChequePNG(ByVal IdMesa As Integer, ByVal formatoCheque As String, ByVal PorPersona As Boolean, ByVal moneda As String) As String
        Dim LaMesa As New BLL.Mesas
        ImpresionChequePNG = LaMesa.ChequeEnPNG(IdMesa, PorPersona)
    End Function

    ''' <summary>
    ''' Forwards the Imprime flag with the table id and returns the resulting string.
    ''' </summary>
    <WebMethod()> _
    Public Function QRMenuDigital(ByVal IdMesa As Integer, ByVal Imprime As Boolean) As String
        Dim LaMesa As New BLL.Mesas
        QRMenuDigital = LaMesa.ImprimeQRMenuDigital(IdMesa, Imprime)
    End Function

    ''' <summary>
    ''' The return type is the nested PagosDeUnaMesa class below, so BLL.Mesas.TraePagosDeUnaMesa
    ''' has to return a list of that exact type.
    ''' </summary>
    <WebMethod()> _
        Public Function TraePagosDeUnaMesa(ByVal IdMesa As Integer) As List(Of PagosDeUnaMesa)
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.TraePagosDeUnaMesa(IdMesa)
    End Function
    ''' <summary>
    ''' Payment record exchanged in both directions: it is returned by TraePagosDeUnaMesa and
    ''' accepted as an array by PagaMesa. Its public fields become the SOAP elements, so renaming
    ''' one changes the contract for every client.
    ''' </summary>
    <Serializable()> _
    Public Class PagosDeUnaMesa
        Public IdPago As Integer
        Public IdFPago As Integer
        Public CodFPago As String
        Public NombreFPago As String
        Public IdMesa As Integer
        Public Monto As Double
        Public Propina As Double
        Public NumCheque As Integer
        Public IdEmpleado As Integer
        Public SePuedeEditar As Integer
        Public PagoPrevio As Integer
        Public OperacionTarjeta As String
    End Class

    ''' <summary>
    ''' The whole array of payments is handed to BLL.Mesas.PagaMesa in one call. An empty array or
    ''' Nothing is passed on as received.
    ''' </summary>
    <WebMethod()> _
    Public Function PagaMesa(ByVal PagosDeLaMesa() As PagosDeUnaMesa) As String
        Dim LaMesa As New BLL.Mesas
        Dim Resultado As String = LaMesa.PagaMesa(PagosDeLaMesa)
        Return Resultado
    End Function
    ''' <summary>
    ''' The recipients arrive as a single string, ListaDeMails, which is passed to the business
    ''' layer unparsed.
    ''' </summary>
    <WebMethod()> _
    Public Function EnviaCuentaPorMail(ByVal ListaDeMails As String, ByVal IdMesa As Integer) As String
        Dim General As New BLL.Generales
        Return General.EnviaChequePorMail(ListaDeMails, IdMesa)
    End Function
    ''' <summary>
    ''' Sends the table id and the course number Tiempo to EnviaAvisosDeTiempos and returns its
    ''' string reply.
    ''' </summary>
    <WebMethod()> _
        Public Function AvisosACocina(ByVal IdMesa As Integer, ByVal Tiempo As Integer) As String
        Dim LaMesa As New BLL.Mesas
        Return LaMesa.EnviaAvisosDeTiempos(IdMesa, Tiempo)
    End Function

    ''' <summary>
    ''' LaComanda(IdMesa) uses the default property of BLL.Comandas indexed by table id to get that
    ''' table's order lines.
    ''' </summary>
    <WebMethod()> _
        Public Function TraeComandasDeUnaMesa(ByVal IdMesa As Integer) As List(Of BLL.Comandas)
        Dim LaComanda As New BLL.Comandas
        Dim Comandas As List(Of BLL.Comandas)
        Comandas = LaComanda(IdMesa)
        Return Comandas
    End Function
    ''' <summary>
    ''' One line of a package as sent by the client to MetePaquete. Modificadores and
    ''' CodigosModificadores are free strings whose format is set by the business layer.
    ''' </summary>
    <Serializable()> _
    Public Class Paquete
        Public IdProducto As Integer
        Public Cantidad As Integer
        Public Monto As Double
        Public Principal As Boolean
        Public Modificadores As String
        Public CodigosModificadores As String
    End Class
    ''' <summary>
    ''' IdProducto is a string here, while other methods use integer product ids. Cantidad is a
    ''' Double, so fractional quantities pass through. NuevaComanda is forwarded with the rest.
    ''' </summary>
    <WebMethod()> _
 Public Function MeteProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdProducto As String, ByVal Cantidad As Double, ByVal Precio As Double, ByVal Monto As Double, ByVal IdEmpleado As Integer, ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal Modificadores As String, ByVal CodigosModificadores As String, ByVal NuevaComanda As Boolean) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.MeteProducto(IdMesa, StatusMesa, NumCheque, IdProducto, Cantidad, Precio, Monto, IdEmpleado, Tiempo, Persona, Modificadores, CodigosModificadores, NuevaComanda)
    End Function
    ''' <summary>
    ''' Forwards to BLL.Comandas.EditaPaquete. Note the argument order IdMesa, NumCheque,
    ''' StatusMesa, unlike the IdMesa, StatusMesa, NumCheque order of MeteProducto; callers must
    ''' follow this signature.
    ''' </summary>
    <WebMethod()> _
     Public Function MetePaquete(ByVal EsteIdMesa As Integer, ByVal EsteNumCheque As Integer, ByVal EsteStatusMesa As Integer, ByVal EsteIdComanda As Integer, ByVal IdEmpleado As Integer, ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal ProductosDeUnPaquete() As Paquete, ByVal NuevaComanda As Boolean) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.EditaPaquete(EsteIdMesa, EsteNumCheque, EsteStatusMesa, EsteIdComanda, IdEmpleado, Tiempo, Persona, ProductosDeUnPaquete, NuevaComanda)
    End Function
    ''' <summary>
    ''' Uses the same IdMesa, NumCheque, StatusMesa order as MetePaquete and identifies the package
    ''' to repeat by EsteIdComanda.
    ''' </summary>
    <WebMethod()> _
        Public Function RepitePaquete(ByVal EsteIdMesa As Integer, ByVal EsteNumCheque As Integer, ByVal EsteStatusMesa As Integer, ByVal EsteIdComanda As Integer, ByVal IdEmpleado As Integer, ByVal NuevaComanda As Boolean) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.RepitePaquete(EsteIdMesa, EsteNumCheque, EsteStatusMesa, EsteIdComanda, IdEmpleado, NuevaComanda)
    End Function
    ''' <summary>
    ''' Sends the new values of the line together with their Original counterparts and QueHizo, so
    ''' the business layer receives both the before and after state in one call.
    ''' </summary>
    <WebMethod()> _
Public Function ModificaProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, ByVal Cantidad As Double, ByVal Monto As Double, ByVal Descuento As Double, ByVal Tiempo As Integer, ByVal Persona As Integer, ByVal Modificadores As String, ByVal CodigosModificadores As String, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, ByVal QueHizo As Integer, ByVal IdMotivo As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.ModificaProducto(IdMesa, StatusMesa, NumCheque, IdComanda, IdEmpleado, Cantidad, Monto, Descuento, Tiempo, Persona, Modificadores, CodigosModificadores, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo, IdMotivo)
    End Function
    ''' <summary>
    ''' Deleting a line carries the original values of the line and a reason id as well as its
    ''' identifiers.
    ''' </summary>
    <WebMethod()> _
    Public Function BorraProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, ByVal IdMotivo As Integer, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, ByVal QueHizo As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.BorraProducto(IdMesa, StatusMesa, NumCheque, IdComanda, IdEmpleado, IdMotivo, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
    End Function
    ''' <summary>
    ''' Moving a single line between tables needs both table triples plus the original values of the
    ''' line.
    ''' </summary>
    <WebMethod()> _
    Public Function CambiaProductoDeMesa(ByVal IdMesaOrigen As Integer, ByVal StatusMesaOrigen As Integer, ByVal NumChequeOrigen As Integer, ByVal IdMesaDestino As Integer, ByVal StatusMesaDestino As Integer, ByVal NumChequeDestino As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, ByVal QueHizo As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.CambiaProductoDeMesa(IdMesaOrigen, StatusMesaOrigen, NumChequeOrigen, IdMesaDestino, StatusMesaDestino, NumChequeDestino, IdComanda, IdEmpleado, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo)
    End Function
    ''' <summary>
    ''' Uses the default property of BLL.Modificadores indexed by product id.
    ''' </summary>
    <WebMethod()> _
       Public Function ModificadoresDeUnProducto(ByVal IdProducto As Integer) As List(Of BLL.Modificadores.SModificadores)
        Dim losModificadores As New BLL.Modificadores
        Return losModificadores(IdProducto)
    End Function
    ''' <summary>
    ''' Returns the modifiers of one product with their maximum and minimum counts.
    ''' </summary>
    <WebMethod()> _
Public Function ModificadoresDeUnProductoConMaxMin(ByVal IdProducto As Integer) As List(Of BLL.Modificadores.SModificadoresConMaxMin)
        Dim losModificadores As New BLL.Modificadores
        Return losModificadores.ModificadoresDeUnProductoConMaximosyMinimos(IdProducto)
    End Function
    ''' <summary>
    ''' The third argument to ImprimeComanda is fixed to False, so a client of this web method
    ''' cannot choose that option.
    ''' </summary>
    <WebMethod()> _
  Public Function ImprimeComanda(ByVal IdMesa As Integer, ByVal NumeroDeCheque As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.ImprimeComanda(IdMesa, NumeroDeCheque, False)
    End Function
    ''' <summary>
    ''' EntrePersonas is an integer array of people the line is split among. It is passed through
    ''' with the original values of the line.
    ''' </summary>
    <WebMethod()> _
Public Function DivideProducto(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdComanda As Integer, ByVal IdEmpleado As Integer, ByVal CantidadOriginal As Double, ByVal MontoOriginal As Double, ByVal TiempoOriginal As Integer, ByVal PersonaOriginal As Integer, ByVal ModificadoresOriginales As String, ByVal CodigosModificadoresOriginales As String, ByVal QueHizo As Integer, ByVal EntrePersonas() As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.DivideProducto(IdMesa, StatusMesa, NumCheque, IdComanda, IdEmpleado, CantidadOriginal, MontoOriginal, TiempoOriginal, PersonaOriginal, ModificadoresOriginales, CodigosModificadoresOriginales, QueHizo, EntrePersonas)
    End Function
    ''' <summary>
    ''' Separates the account of the person CualPersona at the given table.
    ''' </summary>
    <WebMethod()> _
    Public Function SeparaCuentas(ByVal IdMesa As Integer, ByVal StatusMesa As Integer, ByVal NumCheque As Integer, ByVal IdEmpleado As Integer, ByVal CualPersona As Integer) As BLL.Comandas.RespuestaComandas
        Dim LaComanda As New BLL.Comandas
        Return LaComanda.SeparaCuentas(IdMesa, StatusMesa, NumCheque, IdEmpleado, CualPersona)

    End Function
    ''' <summary>
    ''' Charges a payment and tip to a room folio through ZaviaClass instead of the BLL. EsRefund is
    ''' forwarded unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function ZaviaCargoHabitacion(ByVal FolioZavia As String, ByVal IdMesa As Integer, ByVal EstePago As Double, ByVal EstaPropina As Double, ByVal EsRefund As Boolean) As String
        Dim EsteZavia As New ZaviaClass
        Return EsteZavia.CargoAHabitacion(FolioZavia, IdMesa, EstePago, EstaPropina, EsRefund)
    End Function
    ''' <summary>
    ''' Checks a room and returns a ZaviaClass.RespuestaZavia carrying the lookup result.
    ''' </summary>
    <WebMethod()> _
  Public Function ZaviaChecaHabitacionyTraeFolio(ByVal Habitacion As String) As ZaviaClass.RespuestaZavia
        Dim EsteZavia As New ZaviaClass
        Return EsteZavia.ExisteHabitacionyTraeFolio(Habitacion)
    End Function
    ''' <summary>
    ''' Returns the dashboard data that BLL.Generales.Tablero builds for the employee id.
    ''' </summary>
    <WebMethod()> _
  Public Function Tablero(ByVal IdEmpleado As Integer) As BLL.DatosTablero
        Dim General As New BLL.Generales
        Return General.Tablero(IdEmpleado)
    End Function



End Class
