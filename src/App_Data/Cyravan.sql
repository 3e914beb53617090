-- Cyravan: schema and starting rows of the main database (connection strings CyravanConnectionString
-- and CyravanServidor). Tables first, then views, then the rows the code expects to find.

CREATE TABLE Mesas (
    IdMesa int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    NumCheque int NOT NULL,
    FechaDelDia smalldatetime NOT NULL,
    Mesa varchar(500) NOT NULL,
    FechaHora smalldatetime NOT NULL,
    Personas smallint NOT NULL,
    IdEmpleado smallint NOT NULL,
    Total money NULL,
    Descuento money NULL,
    IVA money NULL,
    Propina money NULL,
    StatusMesa tinyint NOT NULL,
    NumFactura int NOT NULL,
    VieneDel int NOT NULL,
    IdCaja int NULL,
    IdCajero int NULL,
    IdDescuento smallint NULL,
    HoraPago smalldatetime NULL,
    IdCliente int NULL,
    CambioAMesa varchar(500) NULL,
    QuienAutoriza int NULL,
    IEPS money NULL,
    IdPrecioEspecial int NULL
)
GO

CREATE TABLE Comandas (
    IdComanda int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdMesa int NOT NULL,
    NumComanda int NOT NULL,
    IdProducto smallint NOT NULL,
    Cantidad float NULL,
    Precio money NOT NULL,
    Descuento money NOT NULL,
    Monto money NOT NULL,
    IVA money NOT NULL,
    IdEmpleado smallint NOT NULL,
    QueHizo tinyint NOT NULL,
    AQueHora smalldatetime NOT NULL,
    Modificadores varchar(1000) NULL,
    Tiempo int NULL,
    Enviada datetime NULL,
    Servida datetime NULL,
    CodigosModificadores varchar(1000) NULL,
    Persona int NULL,
    IEPS money NULL,
    EsPaquete bit NULL,
    IdComandaPaquete int NULL
)
GO

CREATE TABLE Productos (
    IdProducto smallint IDENTITY(1,1) NOT NULL,
    CodigoProducto varchar(50) NOT NULL,
    NomProducto varchar(200) NOT NULL,
    Precio money NOT NULL,
    Iva decimal(5,4) NOT NULL,
    IdGrupo smallint NOT NULL,
    Imagen varchar(500) NULL,
    IdCategoria smallint NULL,
    OrdenEnPantalla smallint NULL,
    Inactivo bit NULL,
    CodigoDeBarras varchar(50) NULL,
    Color int NULL,
    CodigoGrupo varchar(50) NULL,
    CodigoSubGrupo varchar(50) NULL,
    MinMod int NULL,
    MaxMod int NULL,
    IEPS decimal(5,4) NULL,
    EsPaquete bit NULL,
    ElMasCaro bit NOT NULL DEFAULT 0,
    SumaProductos bit NULL,
    PRIMARY KEY (IdProducto, CodigoProducto)
)
GO

CREATE TABLE GrupoProductos (
    IdGrupo smallint IDENTITY(1,1) NOT NULL,
    CodigoGrupo varchar(50) NOT NULL,
    NomGrupo varchar(100) NOT NULL,
    Familia varchar(10) NOT NULL,
    ImpresoraComandas varchar(100) NULL,
    IdImpresora smallint NULL,
    OrdenEnPantalla smallint NOT NULL DEFAULT 0,
    Inactivo bit NULL,
    HoraInicial datetime NULL,
    HoraFinal datetime NULL,
    DiasActivos varchar(7) NOT NULL DEFAULT '1111111',
    Color int NULL,
    IncluirEnComandaMaestra bit NULL,
    PRIMARY KEY (IdGrupo, CodigoGrupo)
)
GO

CREATE TABLE SubGrupoProductos (
    IdSubGrupo int NOT NULL PRIMARY KEY,
    CodigoSubGrupo varchar(50) NOT NULL,
    NomSubGrupo varchar(100) NOT NULL,
    CodigoGrupo varchar(50) NOT NULL
)
GO

CREATE TABLE Productos_Conteo (
    IdProducto smallint NOT NULL PRIMARY KEY,
    CuantosQuedan int NULL
)
GO

CREATE TABLE PreciosEspeciales (
    IdPrecioEspecial int NOT NULL PRIMARY KEY,
    Concepto varchar(100) NOT NULL
)
GO

CREATE TABLE PreciosEspecialesProductos (
    IdPrecioEspecial int NOT NULL,
    IdProducto smallint NOT NULL,
    Precio money NOT NULL,
    PRIMARY KEY (IdPrecioEspecial, IdProducto)
)
GO

CREATE TABLE PaquetesGrupos (
    IdPaqueteGrupo int NOT NULL PRIMARY KEY,
    NombreGrupoPaquete varchar(100) NOT NULL,
    Minimo int NOT NULL,
    Maximo int NOT NULL
)
GO

CREATE TABLE PaquetesProductos (
    IdPaquete int NOT NULL,
    IdPaqueteGrupo int NOT NULL,
    IdProducto smallint NOT NULL,
    PRIMARY KEY (IdPaquete, IdPaqueteGrupo, IdProducto)
)
GO

CREATE TABLE Modificadores (
    IdModificador int NOT NULL PRIMARY KEY,
    CodigoModificador varchar(50) NULL,
    Descripcion varchar(200) NULL,
    Precio money NULL,
    PrecioFijo bit NULL,
    IdGrupoModificador int NULL
)
GO

CREATE TABLE ModificadoresProductos (
    IdProducto smallint NOT NULL,
    IdModificador int NOT NULL,
    PRIMARY KEY (IdProducto, IdModificador)
)
GO

CREATE TABLE GruposModificadores (
    IdGrupoModificador int NOT NULL PRIMARY KEY,
    NombreGrupo varchar(100) NULL,
    Minimo int NULL,
    Maximo int NULL
)
GO

CREATE TABLE GrupoModificadoresProductos (
    IdGrupoModificador int NOT NULL,
    IdProducto smallint NOT NULL,
    Minimo int NULL,
    Maximo int NULL,
    PRIMARY KEY (IdGrupoModificador, IdProducto)
)
GO

CREATE TABLE Parametros (
    IdParametro int NOT NULL PRIMARY KEY,
    NombreParametro varchar(100) NOT NULL,
    Valor varchar(1000) NULL
)
GO

CREATE TABLE Numeros (
    IdNumero int NOT NULL PRIMARY KEY,
    Valor int NULL
)
GO

CREATE TABLE Errores (
    IdError int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Programa nvarchar(100) NULL,
    Version nvarchar(20) NULL,
    Computadora nvarchar(100) NULL,
    IdCliente int NULL,
    IdUnidad int NULL,
    FechaHora datetime NULL,
    Tipo nvarchar(10) NULL,
    Texto nvarchar(max) NULL
)
GO

CREATE TABLE Clientes (
    IdCliente int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    RFC varchar(20) NULL,
    RazonSocial varchar(200) NOT NULL,
    Calle varchar(200) NOT NULL,
    Colonia varchar(100) NOT NULL,
    CP varchar(10) NOT NULL,
    Ciudad varchar(100) NOT NULL,
    Estado varchar(100) NOT NULL,
    Telefono varchar(50) NULL,
    Email varchar(100) NULL,
    EntreCalle1 varchar(200) NULL,
    EntreCalle2 varchar(200) NULL,
    Observaciones varchar(500) NULL,
    Nombre varchar(100) NULL,
    Apellidos varchar(100) NULL,
    Huella nvarchar(max) NULL,
    Tarjeta nvarchar(100) NULL,
    Saldo money NULL,
    Numero varchar(20) NULL,
    NumeroInterior varchar(20) NULL
)
GO

CREATE TABLE Empleados (
    IdEmpleado int NOT NULL PRIMARY KEY,
    NumEmpleado int NOT NULL,
    PassEncriptado varbinary(256) NOT NULL,
    Nombre varchar(100) NOT NULL,
    Apellidos varchar(100) NOT NULL,
    IdPerfil int NOT NULL,
    Inactivo bit NULL
)
GO

CREATE TABLE PermisosPorPerfil (
    IdPerfil int NOT NULL,
    IdFuncion int NOT NULL,
    Permitido bit NOT NULL,
    PRIMARY KEY (IdPerfil, IdFuncion)
)
GO

CREATE TABLE Descuentos (
    IdDescuento int NOT NULL PRIMARY KEY,
    CveDescuento varchar(20) NOT NULL,
    DescripcionDescuento varchar(100) NOT NULL,
    Tipo int NOT NULL,
    Descuento money NOT NULL,
    Inactivo bit NULL,
    Gratis int NULL,
    EnLaCompra int NULL
)
GO

CREATE TABLE DescuentosxHorario (
    IdDescuentoHorario int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdProducto smallint NOT NULL,
    IdDescuento int NOT NULL,
    HoraInicial datetime NOT NULL,
    HoraFinal datetime NOT NULL,
    DiasActivos varchar(7) NOT NULL
)
GO

CREATE TABLE FPagos (
    IdFPago smallint IDENTITY(1,1) NOT NULL,
    CodFPago varchar(10) NOT NULL,
    NombreFPago varchar(100) NOT NULL,
    Comision decimal(5,2) NULL,
    EsEfectivo bit NULL,
    EsExtranjera bit NULL,
    TipoDeCambio money NULL,
    MostrarEnCheque bit NULL,
    ValidacionCliente bit NULL,
    TipoValidacion smallint NULL,
    EsCxC bit NULL,
    SaldoInicial money NULL,
    EsTarjeta bit NULL,
    Cc_Type varchar(20) NULL,
    Tx_Currency varchar(10) NULL,
    ClaveTipoDeCambio varchar(20) NULL,
    CodigoSAT nvarchar(10) NULL,
    PideReferencia bit NULL,
    MaximoPago money NULL,
    MaximoCambio money NULL,
    Inactivo bit NULL,
    PRIMARY KEY (IdFPago, CodFPago)
)
GO

CREATE TABLE Pagos (
    IdPago int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdMesa int NOT NULL,
    IdFPago smallint NOT NULL,
    Monto money NOT NULL,
    Propina money NOT NULL,
    HoraPago smalldatetime NULL,
    IdCliente int NULL,
    MonedaOriginal money NULL,
    CambioEnPesos money NULL,
    CambioEnMonedaOriginal money NULL,
    NombreTarjeta varchar(50) NULL,
    NumeroTarjeta varchar(50) NULL,
    Aprobacion varchar(50) NULL,
    OperacionTarjeta varchar(100) NULL,
    MontoPreAutorizado money NULL,
    TipoDeCambio money NULL,
    IdCajaQuePago int NULL
)
GO

CREATE TABLE CancelacionComandas (
    IdCancelacion int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdCaja int NULL,
    Caja varchar(100) NULL,
    IdComanda int NULL,
    IdMesa int NULL,
    Mesa varchar(500) NULL,
    NumComanda int NULL,
    IdProducto int NULL,
    NomProducto varchar(200) NULL,
    Cantidad float NULL,
    Precio money NULL,
    Descuento money NULL,
    Monto money NULL,
    IVA money NULL,
    IdEmpleado int NULL,
    Quien varchar(201) NULL,
    QueHizo int NULL,
    AQueHora datetime NULL,
    Modificadores varchar(1000) NULL,
    IdMotivo int NULL,
    Motivo varchar(200) NULL,
    ComandaImpresa bit NULL,
    HoraEnvio datetime NULL
)
GO

CREATE TABLE Cajas (
    IdCaja int NOT NULL PRIMARY KEY,
    Descripcion varchar(100) NULL,
    IdPrecioEspecial int NULL,
    ImpresoraCheques varchar(100) NULL
)
GO

CREATE TABLE Motivos (
    IdMotivo int NOT NULL PRIMARY KEY,
    Motivo varchar(200) NULL
)
GO

CREATE TABLE Estaciones (
    IdEstacion int NOT NULL PRIMARY KEY,
    Descripcion varchar(100) NOT NULL,
    IdCaja int NOT NULL,
    ImpresoraCheques varchar(100) NULL
)
GO

CREATE TABLE EstacionesMesas (
    IdEstacionMesa int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IdEstacion int NOT NULL,
    Mesa varchar(500) NOT NULL
)
GO

CREATE TABLE MesasBloqueadas (
    IdMesa int NOT NULL PRIMARY KEY,
    IdCaja int NOT NULL,
    IdEmpleado int NOT NULL
)
GO

CREATE TABLE Impresoras (
    IdImpresora int NOT NULL PRIMARY KEY
)
GO

CREATE TABLE ImpresorasPorCaja (
    IdImpresora int NOT NULL,
    IdCaja int NOT NULL,
    NombreEnCaja varchar(200) NULL,
    ImprimeComandaMaestra varchar(10) NULL,
    Copias int NULL,
    PRIMARY KEY (IdImpresora, IdCaja)
)
GO

CREATE TABLE ImpresorasPorEstacion (
    IdImpresora int NOT NULL,
    IdEstacion int NOT NULL,
    NombreEnEstacion varchar(200) NULL,
    ImprimeComandaMaestra varchar(10) NULL,
    Copias int NULL,
    PRIMARY KEY (IdImpresora, IdEstacion)
)
GO

CREATE TABLE ImpresorasPorGrupoProducto (
    IdImpresora int NOT NULL,
    IdGrupo smallint NULL,
    IdProducto smallint NULL
)
GO

CREATE TABLE AvisosAKDS (
    IdAviso int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Mensaje nvarchar(max) NULL,
    IdCajaQueEnvia int NULL
)
GO

CREATE TABLE Zavia (
    IdMesa int NOT NULL PRIMARY KEY,
    CuentaAbierta bit NULL,
    FolioID varchar(50) NULL
)
GO

-- Views

CREATE VIEW vPermisos AS
SELECT E.IdEmpleado, PP.IdFuncion, PP.Permitido
FROM Empleados E INNER JOIN PermisosPorPerfil PP ON E.IdPerfil = PP.IdPerfil
GO

CREATE VIEW vComandas AS
SELECT C.IdComanda, C.IdMesa, M.Mesa, M.IdCaja, C.NumComanda, C.IdProducto, P.NomProducto, C.Cantidad,
       C.Precio, C.Monto, C.Modificadores, C.Tiempo, C.Persona, C.QueHizo, C.AQueHora, C.Enviada,
       C.IdEmpleado, E.Nombre + ' ' + E.Apellidos AS NombreEmpleado, G.IdGrupo, G.NomGrupo, G.Familia
FROM Comandas C
INNER JOIN Mesas M ON C.IdMesa = M.IdMesa
INNER JOIN Productos P ON C.IdProducto = P.IdProducto
INNER JOIN GrupoProductos G ON P.IdGrupo = G.IdGrupo
LEFT JOIN Empleados E ON C.IdEmpleado = E.IdEmpleado
GO

-- Rows the code expects to find

-- Counters: 1 next cheque number, 2 comanda number, 3 IdCliente and 4 IdUnidad of this
-- installation, 14 number of the last "AC" table.
INSERT INTO Numeros (IdNumero, Valor) VALUES (1, 1)
INSERT INTO Numeros (IdNumero, Valor) VALUES (2, 0)
INSERT INTO Numeros (IdNumero, Valor) VALUES (3, 0)
INSERT INTO Numeros (IdNumero, Valor) VALUES (4, 0)
INSERT INTO Numeros (IdNumero, Valor) VALUES (14, 0)
INSERT INTO Numeros (IdNumero, Valor) VALUES (7, 0)
INSERT INTO Numeros (IdNumero, Valor) VALUES (12, 0)
GO

-- The register. TraeCaja falls back to the row whose Descripcion is the server's machine name:
-- rename it to that name (or set its printer) when the installation is set up.
INSERT INTO Cajas (IdCaja, Descripcion, IdPrecioEspecial, ImpresoraCheques) VALUES (1, HOST_NAME(), NULL, NULL)
GO

-- Parameters, in IdParametro order: Productos reads the 4th and 5th rows of SELECT * FROM Parametros
-- as the times of ids 4 and 5. Id 6 is the business day, dd/mm/yyyy, set to the day of installation.
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (1, 'Nombre del Restaurante', 'Restaurante')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (2, 'Datos Fiscales 1', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (3, 'Datos Fiscales 2', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (4, 'Hora de Inicio del Dia', '06:00')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (5, 'Hora de Fin del Dia', '05:59')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (6, 'Fecha del Dia', RIGHT('0' + CAST(DATEPART(dd, GETDATE()) AS varchar(2)), 2) + '/' + RIGHT('0' + CAST(DATEPART(mm, GETDATE()) AS varchar(2)), 2) + '/' + CAST(DATEPART(yyyy, GETDATE()) AS varchar(4)))
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (9, 'Numero de Cheques', '1')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (10, 'Mensaje en Cheques', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (17, 'Impresora Aviso Familia A', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (18, 'Impresora Aviso Familia B', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (24, 'Imprime Comanda al Cerrar Cuenta', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (45, 'Familias Aviso a Impresoras', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (48, 'Copias Comanda Maestra A', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (49, 'Copias Comanda Maestra B', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (50, 'Al Pagar Imprimir Cheque', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (51, 'Familia Aviso Tiempos', 'M')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (56, 'Mensaje Facturacion', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (67, 'Copias al Pagar', '1')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (82, 'Imprimir Formas de Pago', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (93, 'URL Menu Digital', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (94, 'URL Facturacion', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (95, 'URL Encuesta', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (100, 'Envia Avisos a KDS', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (105, 'Cajas que no Imprimen Cheque', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (303, 'Formato QR Cliente', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (400, 'QR en Cheque (1 = CF, S = MercadoPago)', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (401, 'MercadoPago Collector Id', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (402, 'MercadoPago Access Token', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (403, 'MercadoPago Vigencia de la Orden', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (404, 'MercadoPago Forma de Pago', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (405, 'MercadoPago Sucursal', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (450, 'QR Encuesta', '0')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (470, 'Zavia Activo', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (471, 'Zavia URL', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (472, 'Zavia Usuario', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (473, 'Zavia Contrasena', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (475, 'Zavia Forma de Pago', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (480, 'ADomicilio Activo', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (481, 'ADomicilio URL', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (482, 'ADomicilio Usuario', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (483, 'ADomicilio Contrasena', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (484, 'ADomicilio App Key', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (485, 'ADomicilio Sucursal', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (486, 'ADomicilio Forma de Pago', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (490, 'OlaPago Activo', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (491, 'OlaPago Compania', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (492, 'OlaPago Sucursal', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (493, 'OlaPago Llave', '')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (494, 'OlaPago Produccion', 'N')
INSERT INTO Parametros (IdParametro, NombreParametro, Valor) VALUES (495, 'OlaPago Forma de Pago', '')
GO
