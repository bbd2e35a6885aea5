-- Tables that the suite's jobs read and write, in their plainest T-SQL form (see stubs/SqlServer/README.md).
-- Batches are split on GO lines; a table in a schema other than dbo needs its CREATE SCHEMA batch first.
-- Later parts append their own tables at the end, in a block headed with their name.

-- Company settings and code tables: one row per (company, table, code).
CREATE TABLE gen_tabcod (
    Empresa varchar(10) NOT NULL,
    Tipo varchar(50) NOT NULL,
    Codigo varchar(50) NOT NULL,
    Nemotecnico varchar(50),
    Descripcion varchar(255),
    Texto varchar(255),
    Texto1 varchar(255),
    Texto2 varchar(255),
    Texto3 varchar(255),
    Texto4 varchar(255),
    Texto5 varchar(255),
    Valor1 decimal(18,6),
    Valor2 decimal(18,6),
    Valor3 decimal(18,6),
    Valor4 decimal(18,6),
    Valor5 decimal(18,6),
    Vigencia varchar(10),
    PRIMARY KEY (Empresa, Tipo, Codigo)
)
GO
CREATE TABLE tipodocumento (
    Empresa varchar(10) NOT NULL,
    TipoDocto varchar(20) NOT NULL,
    Descripcion varchar(100),
    Sistema varchar(20),
    Clase varchar(50),
    FolioClase varchar(50),
    Cliente char(1),
    Proveedor char(1),
    TipoCtaCte varchar(20),
    CorrelativoActual int,
    TipoDoctoDte varchar(10),
    LargoNumero int,
    DoctoPropio char(1),
    AsignaNumero char(1),
    LargoSerie int,
    SerieDocto varchar(10),
    Local varchar(20),
    Zona varchar(20),
    CentroCosto varchar(20),
    Comprador varchar(20),
    Vendedor varchar(20),
    Bodega varchar(20),
    ListaPrecio varchar(20),
    Emision varchar(20),
    Centraliza char(1),
    Valoriza char(1),
    Aprobacion char(1),
    FactorMonto int,
    FactorMontoProyectado int,
    FactorInventario int,
    FactorInvProyectado int,
    Analisis varchar(50),
    ProdCentroCosto char(1),
    ProdSerie char(1),
    ProdLote char(1),
    ConexionGL varchar(255),
    ProdAux1 varchar(50),
    ProdAux2 varchar(50),
    ProdAux3 varchar(50),
    ProdAux4 varchar(50),
    ProdAux5 varchar(50),
    ProdAux6 varchar(50),
    ProdAux7 varchar(50),
    ProdAux8 varchar(50),
    ProdAux9 varchar(50),
    ProdAux10 varchar(50),
    ProdAux11 varchar(50),
    ProdAux12 varchar(50),
    ProdAux13 varchar(50),
    ProdAux14 varchar(50),
    ProdAux15 varchar(50),
    ProdAux16 varchar(50),
    ProdAux17 varchar(50),
    ProdAux18 varchar(50),
    ProdAux19 varchar(50),
    ProdAux20 varchar(50),
    ProdValor1 varchar(50),
    ProdValor2 varchar(50),
    ProdValor3 varchar(50),
    ProdValor4 varchar(50),
    ProdValor5 varchar(50),
    ProdValor6 varchar(50),
    ProdValor7 varchar(50),
    ProdValor8 varchar(50),
    ProdValor9 varchar(50),
    ProdValor10 varchar(50),
    ProdValor11 varchar(50),
    ProdValor12 varchar(50),
    ProdValor13 varchar(50),
    ProdValor14 varchar(50),
    ProdValor15 varchar(50),
    ProdValor16 varchar(50),
    ProdValor17 varchar(50),
    ProdValor18 varchar(50),
    ProdValor19 varchar(50),
    ProdValor20 varchar(50),
    Analisis1 varchar(50),
    Analisis2 varchar(50),
    Analisis3 varchar(50),
    Analisis4 varchar(50),
    Analisis5 varchar(50),
    Analisis6 varchar(50),
    Analisis7 varchar(50),
    Analisis8 varchar(50),
    Analisis9 varchar(50),
    Analisis10 varchar(50),
    Analisis11 varchar(50),
    Analisis12 varchar(50),
    Analisis13 varchar(50),
    Analisis14 varchar(50),
    Analisis15 varchar(50),
    Analisis16 varchar(50),
    Analisis17 varchar(50),
    Analisis18 varchar(50),
    Analisis19 varchar(50),
    Analisis20 varchar(50),
    Analisis21 varchar(50),
    Analisis22 varchar(50),
    Analisis23 varchar(50),
    Analisis24 varchar(50),
    Analisis25 varchar(50),
    Analisis26 varchar(50),
    Analisis27 varchar(50),
    Analisis28 varchar(50),
    Analisis29 varchar(50),
    Analisis30 varchar(50),
    AnalisisE1 varchar(50),
    AnalisisE2 varchar(50),
    AnalisisE3 varchar(50),
    AnalisisE4 varchar(50),
    AnalisisE5 varchar(50),
    AnalisisE6 varchar(50),
    AnalisisE7 varchar(50),
    AnalisisE8 varchar(50),
    AnalisisE9 varchar(50),
    AnalisisE10 varchar(50),
    AnalisisE11 varchar(50),
    AnalisisE12 varchar(50),
    AnalisisE13 varchar(50),
    AnalisisE14 varchar(50),
    AnalisisE15 varchar(50),
    AnalisisE16 varchar(50),
    AnalisisE17 varchar(50),
    AnalisisE18 varchar(50),
    AnalisisE19 varchar(50),
    AnalisisE20 varchar(50),
    AnalisisE21 varchar(50),
    AnalisisE22 varchar(50),
    AnalisisE23 varchar(50),
    AnalisisE24 varchar(50),
    AnalisisE25 varchar(50),
    AnalisisE26 varchar(50),
    AnalisisE27 varchar(50),
    AnalisisE28 varchar(50),
    AnalisisE29 varchar(50),
    AnalisisE30 varchar(50),
    AnalisisE31 varchar(50),
    AnalisisE32 varchar(50),
    AnalisisE33 varchar(50),
    AnalisisE34 varchar(50),
    AnalisisE35 varchar(50),
    AnalisisE36 varchar(50),
    AnalisisE37 varchar(50),
    AnalisisE38 varchar(50),
    AnalisisE39 varchar(50),
    AnalisisE40 varchar(50),
    AnalisisE41 varchar(50),
    AnalisisE42 varchar(50),
    AnalisisE43 varchar(50),
    AnalisisE44 varchar(50),
    AnalisisE45 varchar(50),
    AnalisisE46 varchar(50),
    AnalisisE47 varchar(50),
    AnalisisE48 varchar(50),
    AnalisisE49 varchar(50),
    AnalisisE50 varchar(50),
    AnalisisE51 varchar(50),
    AnalisisE52 varchar(50),
    AnalisisE53 varchar(50),
    AnalisisE54 varchar(50),
    AnalisisE55 varchar(50),
    AnalisisE56 varchar(50),
    AnalisisE57 varchar(50),
    AnalisisE58 varchar(50),
    AnalisisE59 varchar(50),
    AnalisisE60 varchar(50),
    vigente varchar(100),
    Referencia varchar(100),
    Valorizado varchar(100),
    CalculoCosto varchar(100),
    OrigenCosto varchar(100),
    ImptoIncluido varchar(100),
    ValidaCredito varchar(100),
    CondPago varchar(100),
    FechaVcto varchar(100),
    ProdBodega varchar(100),
    Ubicacion varchar(100),
    ProdFechaEntrega varchar(100),
    ProdFechavcto varchar(100),
    DoctoFiscal varchar(100),
    InteresCompuesto varchar(100),
    ClasificaDocto varchar(100),
    Valorcero varchar(100),
    PorcLista varchar(100),
    ValStockN varchar(100),
    CentIngDocto varchar(100),
    RescataFormulas varchar(100),
    Adviertestock varchar(100),
    UniMedDynamic varchar(100),
    UniMedDynamicfac varchar(100),
    Multipagina varchar(100),
    NLineasMultipag float,
    FormatoImpresion varchar(100),
    DatosDoctoPV varchar(100),
    DetalleSimple varchar(100),
    AsientoTipo varchar(100),
    Prod varchar(100),
    TicketCambio varchar(100),
    TipoCta varchar(100),
    LeeRapido varchar(100),
    GlosaDocto varchar(100),
    KitVirtual varchar(100),
    Recalcular varchar(100),
    TipoPorcentajeDr2 varchar(100),
    TipoPorcentajeDr3 varchar(100),
    TipoPorcentajeDr4 varchar(100),
    TipoPorcentajeDr5 varchar(100),
    ProrrateoConcepto varchar(100),
    TipoDoctoAsociado varchar(100),
    Factor1 float,
    Factor2 float,
    Factor3 float,
    Factor4 float,
    Factor5 float,
    Factor6 float,
    Factor7 float,
    Factor8 float,
    Factor9 float,
    Factor10 float,
    Factor11 float,
    Factor12 float,
    Factor13 float,
    Factor14 float,
    Factor15 float,
    Factor16 float,
    Factor17 float,
    Factor18 float,
    Factor19 float,
    Factor20 float,
    PRIMARY KEY (Empresa, TipoDocto)
)
GO
CREATE TABLE documento (
    Empresa varchar(50) NOT NULL,
    TipoDocto varchar(50) NOT NULL,
    CtaCte varchar(50),
    Numero varchar(50),
    Correlativo int NOT NULL,
    Fecha datetime,
    IdCtaCte varchar(50),
    Proveedor varchar(50),
    Cliente varchar(50),
    Bodega varchar(50),
    Bodega2 varchar(50),
    Local varchar(50),
    Comprador varchar(50),
    Vendedor varchar(50),
    CentroCosto varchar(20),
    FechaVcto datetime,
    ListaPrecio varchar(20),
    Analisis varchar(50),
    Zona varchar(50),
    TipoCta varchar(50),
    Moneda varchar(50),
    Paridad decimal(18,4),
    RefTipoDocto varchar(50),
    RefCorrelativo int,
    ReferenciaExterna varchar(50),
    Neto decimal(18,4),
    SubTotal decimal(18,4),
    Total decimal(18,4),
    NetoIngreso decimal(18,4),
    SubTotalIngreso decimal(18,4),
    TotalIngreso decimal(18,4),
    Centraliza varchar(50),
    Valoriza varchar(50),
    Costeo varchar(50),
    Aprobacion varchar(50),
    TipoComprobante varchar(50),
    NroComprobante varchar(50),
    FechaComprobante datetime,
    PeriodoLibro varchar(50),
    FactorMonto int,
    FactorMontoProyectado int,
    TipoCtaCte varchar(50),
    Glosa varchar(255),
    Comentario1 varchar(255),
    Comentario2 varchar(255),
    Comentario3 varchar(255),
    Comentario4 varchar(255),
    Estado varchar(50),
    FechaEstado datetime,
    NroMensaje int,
    IdFolioSucursal int,
    Vigencia varchar(50),
    Emitido char(1),
    PorcentajeAsignado decimal(18,4),
    Adjuntos varchar(255),
    Direccion varchar(255),
    Ciudad varchar(50),
    Comuna varchar(50),
    EstadoDir varchar(50),
    Pais varchar(50),
    Contacto varchar(50),
    FechaModif datetime,
    FechaUModif datetime,
    UsuarioModif varchar(50),
    Hora varchar(50),
    DrCondPago decimal(18,4),
    PorcDr1 decimal(18,4),
    PorcDr2 decimal(18,4),
    PorcDr3 decimal(18,4),
    PorcDr4 decimal(18,4),
    NetoBimoneda decimal(18,4),
    SubTotalBimoneda decimal(18,4),
    TotalBimoneda decimal(18,4),
    ParidadBimoneda decimal(18,4),
    ParidadAdic decimal(18,4),
    AnalisisE1 varchar(50),
    AnalisisE2 varchar(50),
    AnalisisE3 varchar(50),
    AnalisisE4 varchar(50),
    AnalisisE5 varchar(50),
    AnalisisE6 varchar(50),
    AnalisisE7 varchar(50),
    AnalisisE8 varchar(50),
    AnalisisE9 varchar(50),
    AnalisisE10 varchar(50),
    AnalisisE11 varchar(50),
    AnalisisE12 varchar(50),
    AnalisisE13 varchar(50),
    AnalisisE14 varchar(50),
    AnalisisE15 varchar(50),
    AnalisisE16 varchar(50),
    AnalisisE17 varchar(50),
    AnalisisE18 varchar(50),
    AnalisisE19 varchar(50),
    AnalisisE20 varchar(50),
    AnalisisE21 varchar(50),
    AnalisisE22 varchar(50),
    AnalisisE23 varchar(50),
    AnalisisE24 varchar(50),
    AnalisisE25 varchar(50),
    AnalisisE26 varchar(50),
    AnalisisE27 varchar(50),
    AnalisisE28 varchar(50),
    AnalisisE29 varchar(50),
    AnalisisE30 varchar(50),
    AnalisisE31 varchar(50),
    AnalisisE32 varchar(50),
    AnalisisE33 varchar(50),
    AnalisisE34 varchar(50),
    AnalisisE35 varchar(50),
    AnalisisE36 varchar(50),
    AnalisisE37 varchar(50),
    AnalisisE38 varchar(50),
    AnalisisE39 varchar(50),
    AnalisisE40 varchar(50),
    AnalisisE41 varchar(50),
    AnalisisE42 varchar(50),
    AnalisisE43 varchar(50),
    AnalisisE44 varchar(50),
    AnalisisE45 varchar(50),
    AnalisisE46 varchar(50),
    AnalisisE47 varchar(50),
    AnalisisE48 varchar(50),
    AnalisisE49 varchar(50),
    AnalisisE50 varchar(50),
    AnalisisE51 varchar(50),
    AnalisisE52 varchar(50),
    AnalisisE53 varchar(50),
    AnalisisE54 varchar(50),
    AnalisisE55 varchar(50),
    AnalisisE56 varchar(50),
    AnalisisE57 varchar(50),
    AnalisisE58 varchar(50),
    AnalisisE59 varchar(50),
    AnalisisE60 varchar(50),
    AnalisisEJSON1 varchar(255),
    super_dr varchar(50),
    UsuarioAprueba varchar(50),
    Clasificacion varchar(50),
    FechaAprueba datetime,
    UsuarioCierre varchar(100),
    FechaCierre datetime,
    Caja varchar(100),
    Donacion float,
    Pago float,
    IdApertura float,
    PRIMARY KEY (Empresa, TipoDocto, Correlativo)
)
GO
CREATE TABLE documentod (
    Empresa varchar(50) NOT NULL,
    TipoDocto varchar(50) NOT NULL,
    Correlativo int NOT NULL,
    Secuencia int NOT NULL,
    Linea int,
    Producto varchar(50),
    Cantidad decimal(18,4),
    PorcentajeDR decimal(18,4),
    PorcentajeDR2 decimal(18,4),
    PorcentajeDR3 decimal(18,4),
    PorcentajeDR4 decimal(18,4),
    PorcentajeDR5 decimal(18,4),
    ValPorcentajeDR1 decimal(18,4),
    ValPorcentajeDR2 decimal(18,4),
    ValPorcentajeDR3 decimal(18,4),
    ValPorcentajeDR4 decimal(18,4),
    ValPorcentajeDR5 decimal(18,4),
    ValPorcentajeDR1Ingreso decimal(18,4),
    ValPorcentajeDR2Ingreso decimal(18,4),
    ValPorcentajeDR3Ingreso decimal(18,4),
    ValPorcentajeDR4Ingreso decimal(18,4),
    ValPorcentajeDR5Ingreso decimal(18,4),
    ValPorcentajeDR1Bimoneda decimal(18,4),
    ValPorcentajeDR2Bimoneda decimal(18,4),
    ValPorcentajeDR3Bimoneda decimal(18,4),
    ValPorcentajeDR4Bimoneda decimal(18,4),
    ValPorcentajeDR5Bimoneda decimal(18,4),
    Precio decimal(18,4),
    SubTotal decimal(18,4),
    Impuesto decimal(18,4),
    Neto decimal(18,4),
    DRGlobal decimal(18,4),
    DRGlobal1 decimal(18,4),
    DRGlobal2 decimal(18,4),
    DRGlobal3 decimal(18,4),
    DRGlobal4 decimal(18,4),
    DRGlobal5 decimal(18,4),
    Total decimal(18,4),
    PrecioAjustado decimal(18,4),
    Costo decimal(18,4),
    UnidadIngreso varchar(50),
    CantidadIngreso decimal(18,4),
    PrecioIngreso decimal(18,4),
    SubTotalIngreso decimal(18,4),
    ImpuestoIngreso decimal(18,4),
    NetoIngreso decimal(18,4),
    DRGlobalIngreso decimal(18,4),
    DRGlobal1Ingreso decimal(18,4),
    DRGlobal2Ingreso decimal(18,4),
    DRGlobal3Ingreso decimal(18,4),
    DRGlobal4Ingreso decimal(18,4),
    DRGlobal5Ingreso decimal(18,4),
    TotalIngreso decimal(18,4),
    Serie varchar(50),
    Lote varchar(50),
    FechaVcto datetime,
    FechaEntrega datetime,
    CentroCosto varchar(20),
    TipoDoctoOrigen varchar(50),
    CorrelativoOrigen int,
    SecuenciaOrigen int,
    Bodega varchar(50),
    CantidadAsignada decimal(18,4),
    Comentario varchar(255),
    FactorInventario decimal(18,4),
    FactorInvProyectado decimal(18,4),
    Fecha datetime,
    Vigente varchar(50),
    Ubicacion varchar(50),
    Cuenta varchar(50),
    Cup varchar(50),
    FactorImpto decimal(18,4),
    SeriePrint varchar(50),
    PrecioListaP decimal(18,4),
    PrecioBimoneda decimal(18,4),
    SubtotalBimoneda decimal(18,4),
    ImpuestoBimoneda decimal(18,4),
    NetoBimoneda decimal(18,4),
    DrGlobalBimoneda decimal(18,4),
    DrGlobal1Bimoneda decimal(18,4),
    DRGlobal2Bimoneda decimal(18,4),
    DRGlobal3Bimoneda decimal(18,4),
    DRGlobal4Bimoneda decimal(18,4),
    DRGlobal5Bimoneda decimal(18,4),
    TotalBimoneda decimal(18,4),
    UniMedDynamic varchar(50),
    ProdAlias varchar(50),
    FechaVigencialp datetime,
    MontoAsignado decimal(18,4),
    DoctoOrigenVal varchar(50),
    nivel int,
    SecciaProceso varchar(50),
    UBICACION2 varchar(50),
    receta varchar(50),
    secuenciakit int,
    OrigenIngreso varchar(50),
    OrigenCodigo varchar(50),
    Aux_Valor1 varchar(100),
    Aux_Valor2 varchar(100),
    Aux_Valor3 varchar(100),
    Aux_Valor4 varchar(100),
    Aux_Valor5 varchar(100),
    Aux_Valor6 varchar(100),
    Aux_Valor7 varchar(100),
    Aux_Valor8 varchar(100),
    Aux_Valor9 varchar(100),
    Aux_Valor10 varchar(100),
    Aux_Valor11 varchar(100),
    Aux_Valor12 varchar(100),
    Aux_Valor13 varchar(100),
    Aux_Valor14 varchar(100),
    Aux_Valor15 varchar(100),
    Aux_Valor16 varchar(100),
    Aux_Valor17 varchar(100),
    Aux_Valor18 varchar(100),
    Aux_Valor19 varchar(100),
    Aux_Valor20 varchar(100),
    Valor1 float,
    Valor2 float,
    Valor3 float,
    Valor4 float,
    Valor5 float,
    Valor6 float,
    Valor7 float,
    Valor8 float,
    Valor9 float,
    Valor10 float,
    Valor11 float,
    Valor12 float,
    Valor13 float,
    Valor14 float,
    Valor15 float,
    Valor16 float,
    Valor17 float,
    Valor18 float,
    Valor19 float,
    Valor20 float,
    Analisis1 varchar(100),
    Analisis2 varchar(100),
    Analisis3 varchar(100),
    Analisis4 varchar(100),
    Analisis5 varchar(100),
    Analisis6 varchar(100),
    Analisis7 varchar(100),
    Analisis8 varchar(100),
    Analisis9 varchar(100),
    Analisis10 varchar(100),
    Analisis11 varchar(100),
    Analisis12 varchar(100),
    Analisis13 varchar(100),
    Analisis14 varchar(100),
    Analisis15 varchar(100),
    Analisis16 varchar(100),
    Analisis17 varchar(100),
    Analisis18 varchar(100),
    Analisis19 varchar(100),
    Analisis20 varchar(100),
    Analisis21 varchar(100),
    Analisis22 varchar(100),
    Analisis23 varchar(100),
    Analisis24 varchar(100),
    Analisis25 varchar(100),
    Analisis26 varchar(100),
    Analisis27 varchar(100),
    Analisis28 varchar(100),
    Analisis29 varchar(100),
    Analisis30 varchar(100),
    PRIMARY KEY (Empresa, TipoDocto, Correlativo, Secuencia)
)
GO
CREATE TABLE documentop (
    Empresa varchar(50) NOT NULL,
    TipoDocto varchar(50) NOT NULL,
    Correlativo int NOT NULL,
    Linea int NOT NULL,
    CodigoPago varchar(50),
    TipoPago varchar(50),
    FechaVcto datetime,
    Monto decimal(18,4),
    MontoIngreso decimal(18,4),
    TipoDoctoPago varchar(50),
    NroDoctoPago varchar(50),
    Cuenta varchar(50),
    MontoBimoneda decimal(18,4),
    AjusteBimoneda decimal(18,4),
    Entidad varchar(50),
    NumAutoriza varchar(50),
    CuentaPago varchar(50),
    LineaTipo int,
    FechaVctoTarjeta varchar(100),
    PropietarioTarjeta varchar(100),
    FechaVctoDocto datetime,
    RutComprador varchar(100),
    RutGirador varchar(100),
    MonedaPago varchar(100),
    MontoPago float,
    ParidadPago float,
    ValorGenerico varchar(100),
    PRIMARY KEY (Empresa, TipoDocto, Correlativo, Linea)
)
GO
CREATE TABLE documentov (
    Empresa varchar(50) NOT NULL,
    TipoDocto varchar(50) NOT NULL,
    Correlativo int NOT NULL,
    Nombre varchar(50) NOT NULL,
    Orden int,
    Factor decimal(18,4),
    Monto decimal(18,4),
    MontoIngreso decimal(18,4),
    Ajuste decimal(18,4),
    AjusteIngreso decimal(18,4),
    Texto varchar(255),
    Porcentaje decimal(18,4),
    MontoBimoneda decimal(18,4),
    PRIMARY KEY (Empresa, TipoDocto, Correlativo, Nombre)
)
GO
CREATE TABLE ctacte (
    Empresa varchar(10) NOT NULL,
    TipoCtaCte varchar(20) NOT NULL,
    CtaCte varchar(20) NOT NULL,
    IdCtaCte int,
    RazonSocial varchar(100),
    Sigla varchar(50),
    Rut varchar(20),
    Giro varchar(100),
    Direccion varchar(255),
    Comuna varchar(50),
    Ciudad varchar(50),
    Region varchar(50),
    Pais varchar(50),
    Telefono varchar(50),
    Fax varchar(50),
    Email varchar(100),
    Contacto varchar(100),
    Zona varchar(20),
    Vendedor varchar(20),
    CondPago varchar(20),
    ListaPrecio varchar(20),
    LimiteCredito decimal(18,4),
    VigenciaCredito datetime,
    Vigencia char(1),
    PorcDr1 decimal(18,4),
    PorcDr2 decimal(18,4),
    PorcDr3 decimal(18,4),
    PorcDr4 decimal(18,4),
    Comentario varchar(255),
    Agrupardoctosig varchar(100),
    Codlegal varchar(100),
    Direccionenvio varchar(100),
    PRIMARY KEY (Empresa, TipoCtaCte, CtaCte)
)
GO
CREATE TABLE producto (
    Empresa varchar(10) NOT NULL,
    Producto varchar(30) NOT NULL,
    Glosa varchar(100),
    TipoProducto varchar(20),
    Vigente char(1),
    Unidad varchar(10),
    Decimales int,
    Familia varchar(20),
    SubFamilia varchar(20),
    Exento char(1),
    Costeable char(1),
    StockMinimo decimal(18,4),
    StockMaximo decimal(18,4),
    ProdSerie char(1),
    ProdLote char(1),
    Act_grupo varchar(100),
    Act_seriecartola varchar(100),
    Compuesto varchar(100),
    Costo float,
    Costoestandar float,
    Decimalesalt float,
    Factor1 float,
    Factor10 float,
    Factor11 float,
    Factor12 float,
    Factor13 float,
    Factor14 float,
    Factor15 float,
    Factor16 float,
    Factor17 float,
    Factor18 float,
    Factor19 float,
    Factor2 float,
    Factor20 float,
    Factor3 float,
    Factor4 float,
    Factor5 float,
    Factor6 float,
    Factor7 float,
    Factor8 float,
    Factor9 float,
    Factoralt float,
    Fechavcto datetime,
    Kitvirtual varchar(100),
    Lote varchar(100),
    Mascara varchar(100),
    Precioventa float,
    Serie varchar(100),
    Unidadalt varchar(100),
    Validastock varchar(100),
    PRIMARY KEY (Empresa, Producto)
)
GO
-- One row, for the SELECT ... FROM Dual forms.
CREATE TABLE Dual (Dummy char(1))
GO
CREATE SCHEMA security
GO
-- Connection entries of the security database.
CREATE TABLE security.seg_conex (
    Conecta varchar(50) NOT NULL PRIMARY KEY,
    Descripcion varchar(100),
    Servidor varchar(100),
    BaseDatos varchar(100)
)
GO
-- ===== Part 040 (sign-in: sConexion) =====
-- A user's rights on a system's component in a company (security database).
CREATE TABLE seg_permiso (
    sistema varchar(20) NOT NULL,
    componente varchar(50) NOT NULL,
    empresa varchar(10) NOT NULL,
    usr varchar(20) NOT NULL,
    permisos varchar(10),
    parametro varchar(255),
    PRIMARY KEY (sistema, componente, empresa, usr)
)
GO
-- The audit log that sConexion.RegistraTransacciones writes (security database).
CREATE TABLE AUD_LOG (
    CodEmpresa varchar(10) NOT NULL,
    CodLog int NOT NULL,
    Fecha datetime,
    Usuario varchar(20),
    Sistema varchar(20),
    HoraInicio varchar(10),
    HoraFin varchar(10),
    Accion char(1),
    Opcion varchar(50),
    Texto varchar(255),
    PRIMARY KEY (CodEmpresa, CodLog)
)
GO

-- ===== Parts 032, 027, 037 (POS parameter and document data layers) =====
CREATE TABLE TipoDocumentoSeg (
    Empresa varchar(100),
    TipoDocto varchar(100),
    Usr varchar(100),
    Permisos varchar(100),
    Parametro varchar(100)
)
GO
CREATE TABLE TipoDocumentoFormula (
    Empresa varchar(100),
    TipoDocto varchar(100),
    Nombre varchar(100),
    Orden int,
    Visible float,
    Porcentaje float,
    Expresion varchar(255),
    Titulo varchar(100),
    FechaInicio datetime,
    FechaFin datetime,
    Cuenta varchar(100),
    Factor float,
    Validacion varchar(255),
    ValidacionMsg varchar(255),
    Prorrateo float,
    Tipo varchar(100),
    DistDescGlobal float
)
GO
CREATE TABLE TipoDocumentoRel (
    Empresa varchar(100),
    TipoDoctoOrigen varchar(100),
    TipoDoctoDestino varchar(100)
)
GO
CREATE TABLE TipoDocumentoProd (
    Empresa varchar(100),
    TipoDocto varchar(100),
    TipoProducto varchar(100)
)
GO
CREATE TABLE gen_tascam (
    Empresa varchar(100),
    Moneda varchar(100),
    Fecha datetime,
    Valor float
)
GO
CREATE TABLE CtaCteDirecciones (
    Empresa varchar(100),
    Ciudad varchar(100),
    Comuna varchar(100),
    Ctacte varchar(100),
    Direccion varchar(100),
    Estado varchar(100),
    Pais varchar(100),
    Tipoctacte varchar(100)
)
GO
CREATE TABLE ProdBodegas (
    Empresa varchar(100),
    Bodega varchar(100),
    Producto varchar(100),
    Ubicacion varchar(100),
    Stockminimo float
)
GO
CREATE TABLE ProdCodBarra (
    Empresa varchar(100),
    Codbarra varchar(100),
    Factorub float,
    Producto varchar(100),
    Unidad varchar(100)
)
GO
CREATE TABLE ProdReceta (
    Empresa varchar(100),
    Cantidad float,
    Cantidadi float,
    Linea int,
    Proceso varchar(100),
    Producto varchar(100),
    Productoi varchar(100),
    Receta varchar(100),
    Unidadi varchar(100)
)
GO
CREATE TABLE RelCtaCteProd (
    Empresa varchar(100),
    Ctacte varchar(100),
    Factor float,
    Moneda varchar(100),
    Precio float,
    Predeterminado float,
    Producto varchar(100),
    Productoctacte varchar(100),
    Unidad varchar(100)
)
GO
CREATE TABLE ListaPrecio (
    Empresa varchar(100),
    Idlisprecio float,
    Lisprecio varchar(100)
)
GO
CREATE TABLE ListaPrecioD (
    Empresa varchar(100),
    Cantidad float,
    Fechavigencia datetime,
    Idlisprecio float,
    Intervalo float,
    Moneda varchar(100),
    Porcentajeint float,
    Porcmaxdesc float,
    Porcmaxdesc1 float,
    Porcmaxdesc2 float,
    Porcmaxdesc3 float,
    Porcmaxdesc4 float,
    Porcmaxdesc5 float,
    Producto varchar(100),
    Tipo varchar(100),
    Tipotramodif varchar(100),
    Valor float,
    Valorc float
)
GO
CREATE TABLE ListaPrecioT (
    Empresa varchar(100),
    Idlisprecio float,
    Porcentaje float,
    Receta varchar(100),
    Subtipo varchar(100),
    Tfinal float,
    Tinicial float
)
GO
CREATE TABLE Cajas_lprecio (
    Empresa varchar(100),
    Caja varchar(100),
    Listaprecio varchar(100)
)
GO
CREATE TABLE CajasMov (
    Empresa varchar(100),
    Abierta varchar(100),
    Fecha datetime,
    Hora varchar(8),
    Idcaja float,
    Idmov float,
    Usuario varchar(100)
)
GO
CREATE TABLE con_movcom (
    Empresa varchar(100),
    Aux_valor varchar(100),
    Correlativo int,
    Cuenta varchar(100),
    Debe_origen float,
    Estado varchar(100),
    Fecha datetime,
    Fechavcto datetime,
    Haber_origen float,
    Proceso varchar(100),
    Referencia varchar(100),
    Tipo_comprobante varchar(100),
    Tipo_documento varchar(100)
)
GO
CREATE TABLE con_ctacon (
    Empresa varchar(100),
    Alias_cuenta varchar(100),
    Cuenta varchar(100),
    Descripcion varchar(100),
    Ind_analisis varchar(100),
    Tipo_cuenta varchar(100)
)
GO
CREATE TABLE DoctoProdDetalle (
    Empresa varchar(100),
    TipoDocto varchar(100),
    Correlativo int,
    Linea int,
    ProductoFinal varchar(100),
    Descripcion varchar(255),
    Cantidad float,
    SecuenciaProd1 float,
    SecuenciaProd1Desc varchar(100),
    Grupo1Titulo varchar(100),
    Grupo1Producto varchar(100),
    Grupo1CantidadAlto float,
    Grupo1CantidadAncho float,
    Grupo1Unidad varchar(100),
    Grupo1Precio float,
    SecuenciaProd2 float,
    SecuenciaProd2Desc varchar(100),
    Grupo2Titulo varchar(100),
    Grupo2Producto varchar(100),
    Grupo2CantidadAlto float,
    Grupo2CantidadAncho float,
    Grupo2Unidad varchar(100),
    Grupo2Precio float,
    SecuenciaProd3 float,
    SecuenciaProd3Desc varchar(100),
    Grupo3Titulo varchar(100),
    Grupo3Producto varchar(100),
    Grupo3CantidadAlto float,
    Grupo3CantidadAncho float,
    Grupo3Unidad varchar(100),
    Grupo3Precio float,
    Grupo4Producto varchar(100),
    Grupo4Titulo varchar(100),
    Grupo5Producto varchar(100),
    Grupo5Titulo varchar(100),
    Grupo6Producto varchar(100),
    Grupo6Titulo varchar(100),
    Grupo7Producto varchar(100),
    Grupo7Titulo varchar(100),
    Grupo8Producto varchar(100),
    Grupo8Titulo varchar(100),
    PrecioFinal float,
    Comentario varchar(255),
    Grupo1ValorNum float,
    Grupo2ValorNum float,
    Grupo3ValorNum float,
    Grupo1AltoXAnchoMT2 float,
    Grupo2AltoXAnchoMT2 float,
    Grupo3AltoXAnchoMT2 float,
    CantidadMT2Total float,
    CantidadMTLinealTotal float
)
GO
CREATE TABLE blob_documentos (
    Empresa varchar(100),
    TipoDocto varchar(100),
    Correlativo int,
    Analisis varchar(100),
    fname varchar(255),
    blobimg image
)
GO
CREATE TABLE blob_documentosD (
    Empresa varchar(100),
    TipoDocto varchar(100),
    Correlativo int,
    Producto varchar(100),
    Linea int,
    Analisis varchar(100),
    fname varchar(255),
    blobimg image
)
GO
-- Stock by product, warehouse and location, from the inventory movements of the document lines.
CREATE VIEW StockProducto1 AS
SELECT d.Empresa, d.Producto, p.Glosa DescProducto, d.Bodega, d.Ubicacion, SUM(d.Cantidad * d.FactorInventario) Stock
FROM DocumentoD d INNER JOIN Producto p ON p.Empresa = d.Empresa AND p.Producto = d.Producto
WHERE d.FactorInventario <> 0 AND d.Vigente NOT IN ('A', 'P')
GROUP BY d.Empresa, d.Producto, p.Glosa, d.Bodega, d.Ubicacion
GO
-- ===== Part 039 (TTipoDocumento.Load): the linked-analysis columns of tipodocumento =====
ALTER TABLE tipodocumento ADD Asiganalisis1 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis2 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis3 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis4 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis5 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis6 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis7 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis8 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis9 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis10 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis11 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis12 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis13 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis14 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis15 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis16 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis17 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis18 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis19 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis20 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis21 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis22 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis23 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis24 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis25 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis26 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis27 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis28 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis29 varchar(50)
ALTER TABLE tipodocumento ADD Asiganalisis30 varchar(50)
GO
-- ===== Parts 016, 050 (transaction-annex exporter): schema raltaren =====
-- The specification (ATCodigos: one row per destination field, DatoSql over the source table Tabla, and the
-- '@@' rows: @@CondTipoDocto, @@CondArea, @@Correlativo), the document type of each area, the destination
-- fields, the annex tables that procedure raltaren.ATExportaDatos fills, and the tables it reads.
CREATE SCHEMA raltaren
GO
CREATE TABLE raltaren.ATCodigos (Linea int, Empresa varchar(20), Area varchar(25), Tag varchar(50), Tabla varchar(50), DatoSql varchar(2000),
    Campo_Destino varchar(50), Tabla_Destino varchar(50), Habilitado int, Obligatorio varchar(1))
CREATE TABLE raltaren.ATMapTDoctos (Empresa varchar(20), Area varchar(25), TipoDocto varchar(40))
CREATE TABLE raltaren.ATTiposDestino (Tabla varchar(50), Campo varchar(50), NombreTipo varchar(20), Tipo varchar(40), Largo int, Eval varchar(100),
    IdInterno int, Orden int, OrdenAgrupa int, OperAgrupa varchar(20))
CREATE TABLE raltaren.ATCompras (idCompras int, Empresa varchar(20), idProv varchar(20), tipoComprobante varchar(40), fechaRegistro varchar(10),
    secuencial varchar(20), baseImponible decimal(18,2), montoIva decimal(18,2), MontoTituloGratuito decimal(18,2), valorRetServicios decimal(18,2))
CREATE TABLE raltaren.ATComprasAir (idCompras int, codRetAir varchar(5), baseImpAir decimal(18,2), valRetAir decimal(18,2))
CREATE TABLE raltaren.ATVentas (idVentas int, Empresa varchar(20), idCliente varchar(20), tipoComprobante varchar(40), numeroComprobantes int,
    baseImponible decimal(18,2), montoIva decimal(18,2))
CREATE TABLE raltaren.ATImportacion (idImportacion int, Empresa varchar(20), idProv varchar(20), valorCIF decimal(18,2), montoIce decimal(18,2))
CREATE TABLE raltaren.ATImportacionAir (idImportacion int, codRetAir varchar(5), valRetAir decimal(18,2))
CREATE TABLE raltaren.ATExportacion (idExportacion int, Empresa varchar(20), idCliente varchar(20), valorFOB decimal(18,2))
CREATE TABLE raltaren.Documento (Empresa varchar(20), TipoDocto varchar(40), Correlativo numeric(9, 0), CtaCte varchar(20), RefCorrelativo numeric(9, 0),
    Vigencia varchar(1), Numero varchar(20), Fecha datetime, Neto decimal(18,2), Iva decimal(18,2), Total decimal(18,2))
CREATE TABLE raltaren.CtaCte (Empresa varchar(20), CtaCte varchar(20), Rut varchar(20), RazonSocial varchar(100))
CREATE TABLE raltaren.TipoDocumento (Empresa varchar(20), TipoDocto varchar(40), Clase varchar(40), Sistema varchar(20), FactorMonto int,
    FactorInventario int, Vigencia varchar(1))
CREATE TABLE raltaren.Gen_TabCod (Empresa varchar(20), Tipo varchar(20), Codigo varchar(20), Texto varchar(255))
GO

-- ===== Parts 015, 046 (document injector): the staging tables that GenDocumento.Create and its
-- detail, payment and value lines insert into, and that GenDocumento.EXISTE reads =====
CREATE TABLE gen_documento (
    Empresa varchar(255),
    TipoDocto varchar(255),
    Correlativo varchar(255),
    CtaCte varchar(255),
    Numero varchar(255),
    Fecha datetime,
    Proveedor varchar(255),
    Cliente varchar(255),
    Bodega varchar(255),
    Bodega2 varchar(255),
    Local varchar(255),
    Comprador varchar(255),
    Vendedor varchar(255),
    CentroCosto varchar(255),
    FechaVcto datetime,
    ListaPrecio varchar(255),
    Analisis varchar(255),
    Zona varchar(255),
    TipoCta varchar(255),
    Moneda varchar(255),
    Paridad varchar(255),
    RefTipoDocto varchar(255),
    RefCorrelativo varchar(255),
    ReferenciaExterna varchar(255),
    Neto varchar(255),
    Subtotal varchar(255),
    Total varchar(255),
    NetoIngreso varchar(255),
    SubTotalIngreso varchar(255),
    TotalIngreso varchar(255),
    Centraliza varchar(255),
    Valoriza varchar(255),
    costeo varchar(255),
    Aprobacion varchar(255),
    TipoComprobante varchar(255),
    NroComprobante varchar(255),
    FechaComprobante datetime,
    PeriodoLibro varchar(255),
    FactorMonto varchar(255),
    FactorMontoProyectado varchar(255),
    TipoCtaCte varchar(255),
    IdCtaCte varchar(255),
    Glosa varchar(255),
    Comentario1 varchar(255),
    Comentario2 varchar(255),
    Comentario3 varchar(255),
    Comentario4 varchar(255),
    Estado varchar(255),
    FechaEstado datetime,
    NroMensaje varchar(255),
    Vigencia varchar(255),
    Emitido varchar(255),
    PorcentajeAsignado varchar(255),
    Adjuntos varchar(255),
    direccion varchar(255),
    Ciudad varchar(255),
    comuna varchar(255),
    EstadoDir varchar(255),
    Pais varchar(255),
    Contacto varchar(255),
    FechaModif datetime,
    FechaUModif datetime,
    UsuarioModif varchar(255),
    ComisionCantidad varchar(255),
    comisionLPrecio varchar(255),
    ComisionMonto varchar(255),
    Hora varchar(255),
    Caja varchar(255),
    Pago varchar(255),
    Donacion varchar(255),
    IdApertura varchar(255),
    DrCondPago varchar(255),
    PorcDr1 varchar(255),
    PorcDr2 varchar(255),
    PorcDr3 varchar(255),
    PorcDr4 varchar(255),
    Multipagina varchar(255),
    NetoBimoneda varchar(255),
    SubtotalBimoneda varchar(255),
    TotalBimoneda varchar(255),
    ParidadBimoneda varchar(255),
    ParidadAdic varchar(255),
    AnalisisE1 varchar(255),
    AnalisisE2 varchar(255),
    AnalisisE3 varchar(255),
    AnalisisE4 varchar(255),
    UsuarioAprueba varchar(255),
    AnalisisE5 varchar(255),
    AnalisisE6 varchar(255),
    AnalisisE7 varchar(255),
    AnalisisE8 varchar(255),
    AnalisisE9 varchar(255),
    AnalisisE10 varchar(255),
    AnalisisE11 varchar(255),
    AnalisisE12 varchar(255),
    AnalisisE13 varchar(255),
    AnalisisE14 varchar(255),
    AnalisisE15 varchar(255),
    AnalisisE16 varchar(255),
    AnalisisE17 varchar(255),
    AnalisisE18 varchar(255),
    AnalisisE19 varchar(255),
    AnalisisE20 varchar(255),
    IdFolioSucursal varchar(255),
    SUPER_DR varchar(255),
    usuariocierre varchar(255),
    FechaCierre datetime,
    AnalisisE21 varchar(255),
    AnalisisE22 varchar(255),
    AnalisisE23 varchar(255),
    AnalisisE24 varchar(255),
    AnalisisE25 varchar(255),
    AnalisisE26 varchar(255),
    AnalisisE27 varchar(255),
    AnalisisE28 varchar(255),
    AnalisisE29 varchar(255),
    AnalisisE30 varchar(255),
    AnalisisE31 varchar(255),
    AnalisisE32 varchar(255),
    AnalisisE33 varchar(255),
    AnalisisE34 varchar(255),
    AnalisisE35 varchar(255),
    AnalisisE36 varchar(255),
    AnalisisE37 varchar(255),
    AnalisisE38 varchar(255),
    AnalisisE39 varchar(255),
    AnalisisE40 varchar(255),
    AnalisisE41 varchar(255),
    AnalisisE42 varchar(255),
    AnalisisE43 varchar(255),
    AnalisisE44 varchar(255),
    AnalisisE45 varchar(255),
    AnalisisE46 varchar(255),
    AnalisisE47 varchar(255),
    AnalisisE48 varchar(255),
    AnalisisE49 varchar(255),
    AnalisisE50 varchar(255),
    AnalisisE51 varchar(255),
    AnalisisE52 varchar(255),
    AnalisisE53 varchar(255),
    AnalisisE54 varchar(255),
    AnalisisE55 varchar(255),
    AnalisisE56 varchar(255),
    AnalisisE57 varchar(255),
    AnalisisE58 varchar(255),
    AnalisisE59 varchar(255),
    AnalisisE60 varchar(255),
    FechaAprueba datetime,
    nroimprimir varchar(255),
    telefono varchar(255),
    fax varchar(255),
    clasificacion varchar(255)
)
GO
CREATE TABLE gen_documentod (
    Empresa varchar(255),
    TipoDocto varchar(255),
    Correlativo bigint,
    Secuencia varchar(255),
    Linea varchar(255),
    Producto varchar(255),
    Cantidad varchar(255),
    Precio varchar(255),
    PorcentajeDR varchar(255),
    SubTotal varchar(255),
    Impuesto varchar(255),
    Neto varchar(255),
    DRGlobal varchar(255),
    Costo varchar(255),
    Total varchar(255),
    PrecioAjustado varchar(255),
    UnidadIngreso varchar(255),
    CantidadIngreso varchar(255),
    PrecioIngreso varchar(255),
    SubTotalIngreso varchar(255),
    ImpuestoIngreso varchar(255),
    NetoIngreso varchar(255),
    DRGlobalIngreso varchar(255),
    TotalIngreso varchar(255),
    Serie varchar(255),
    Lote varchar(255),
    FechaVcto datetime,
    TipoDoctoOrigen varchar(255),
    CorrelativoOrigen varchar(255),
    SecuenciaOrigen varchar(255),
    Bodega varchar(255),
    CentroCosto varchar(255),
    Proceso varchar(255),
    FactorInventario varchar(255),
    FactorInvProyectado varchar(255),
    FechaEntrega datetime,
    CantidadAsignada varchar(255),
    Fecha datetime,
    Nivel bigint,
    SecciaProceso varchar(255),
    Comentario varchar(255),
    Vigente varchar(255),
    FechaModif datetime,
    Aux_valor1 varchar(255),
    Aux_valor2 varchar(255),
    Aux_valor3 varchar(255),
    Aux_valor4 varchar(255),
    Aux_valor5 varchar(255),
    Aux_valor6 varchar(255),
    Aux_valor7 varchar(255),
    Aux_valor8 varchar(255),
    Aux_valor9 varchar(255),
    Aux_valor10 varchar(255),
    Aux_valor11 varchar(255),
    Aux_valor12 varchar(255),
    Aux_valor13 varchar(255),
    Aux_valor14 varchar(255),
    Aux_valor15 varchar(255),
    Aux_valor16 varchar(255),
    Aux_valor17 varchar(255),
    Aux_valor18 varchar(255),
    Aux_valor19 varchar(255),
    Aux_valor20 varchar(255),
    Valor1 varchar(255),
    Valor2 varchar(255),
    Valor3 varchar(255),
    Valor4 varchar(255),
    Valor5 varchar(255),
    Valor6 varchar(255),
    Valor7 varchar(255),
    Valor8 varchar(255),
    Valor9 varchar(255),
    Valor10 varchar(255),
    Valor11 varchar(255),
    Valor12 varchar(255),
    Valor13 varchar(255),
    Valor14 varchar(255),
    Valor15 varchar(255),
    Valor16 varchar(255),
    Valor17 varchar(255),
    Valor18 varchar(255),
    Valor19 varchar(255),
    Valor20 varchar(255),
    CUP varchar(255),
    Ubicacion varchar(255),
    Ubicacion2 varchar(255),
    Cuenta varchar(255),
    RFGrupo1 varchar(255),
    RFGrupo2 varchar(255),
    RFGrupo3 varchar(255),
    Estado_Prod varchar(255),
    Placa varchar(255),
    Transportista varchar(255),
    TipoPallet varchar(255),
    TipoCaja varchar(255),
    FactorImpto decimal(18,6),
    SeriePrint varchar(255),
    PrecioBimoneda varchar(255),
    SubtotalBimoneda varchar(255),
    ImpuestoBimoneda varchar(255),
    NetoBimoneda varchar(255),
    DrGlobalBimoneda varchar(255),
    TotalBimoneda varchar(255),
    PrecioListaP varchar(255),
    Analisis1 varchar(255),
    Analisis2 varchar(255),
    Analisis3 varchar(255),
    Analisis4 varchar(255),
    Analisis5 varchar(255),
    Analisis6 varchar(255),
    Analisis7 varchar(255),
    Analisis8 varchar(255),
    Analisis9 varchar(255),
    Analisis10 varchar(255),
    Analisis11 varchar(255),
    Analisis12 varchar(255),
    Analisis13 varchar(255),
    Analisis14 varchar(255),
    Analisis15 varchar(255),
    Analisis16 varchar(255),
    Analisis17 varchar(255),
    Analisis18 varchar(255),
    Analisis19 varchar(255),
    Analisis20 varchar(255),
    Analisis21 varchar(255),
    Analisis22 varchar(255),
    Analisis23 varchar(255),
    Analisis24 varchar(255),
    Analisis25 varchar(255),
    Analisis26 varchar(255),
    Analisis27 varchar(255),
    Analisis28 varchar(255),
    Analisis29 varchar(255),
    Analisis30 varchar(255),
    FechaVigenciaLp datetime,
    LoteDestino varchar(255),
    SerieDestino varchar(255),
    UniMedDynamic varchar(255),
    ProdAlias varchar(255),
    DoctoOrigenVal varchar(255),
    DRGlobal1 varchar(255),
    DRGlobal2 varchar(255),
    DRGlobal3 varchar(255),
    DRGlobal4 varchar(255),
    DRGlobal5 varchar(255),
    DRGlobal1Ingreso varchar(255),
    DRGlobal2Ingreso varchar(255),
    DRGlobal3Ingreso varchar(255),
    DRGlobal4Ingreso varchar(255),
    DRGlobal5Ingreso varchar(255),
    DRGlobal1Bimoneda varchar(255),
    DRGlobal2Bimoneda varchar(255),
    DRGlobal3Bimoneda varchar(255),
    DRGlobal4Bimoneda varchar(255),
    DRGlobal5Bimoneda varchar(255),
    PorcentajeDr2 varchar(255),
    PorcentajeDr3 varchar(255),
    PorcentajeDr4 varchar(255),
    PorcentajeDr5 varchar(255),
    ValPorcentajeDr1 varchar(255),
    ValPorcentajeDr2 varchar(255),
    ValPorcentajeDr3 varchar(255),
    ValPorcentajeDr4 varchar(255),
    ValPorcentajeDr5 varchar(255),
    ValPorcentajeDr1Ingreso varchar(255),
    ValPorcentajeDr2Ingreso varchar(255),
    ValPorcentajeDr3Ingreso varchar(255),
    ValPorcentajeDr4Ingreso varchar(255),
    ValPorcentajeDr5Ingreso varchar(255),
    ValPorcentajeDr1Bimoneda varchar(255),
    ValPorcentajeDr2Bimoneda varchar(255),
    ValPorcentajeDr3Bimoneda varchar(255),
    ValPorcentajeDr4Bimoneda varchar(255),
    ValPorcentajeDr5Bimoneda varchar(255),
    CostoBimoneda varchar(255),
    CupBimoneda varchar(255),
    MontoAsignado varchar(255),
    OrigenIngreso varchar(255),
    OrigenCodigo varchar(255)
)
GO
CREATE TABLE gen_documentop (
    Empresa varchar(255),
    TipoDocto varchar(255),
    Correlativo bigint,
    Linea bigint,
    CodigoPago varchar(255),
    TipoPago varchar(255),
    FechaVcto datetime,
    Monto varchar(255),
    MontoIngreso varchar(255),
    TipoDoctoPago varchar(255),
    NroDoctoPago varchar(255),
    Cuenta varchar(255),
    MontoBimoneda varchar(255),
    AjusteBimoneda varchar(255),
    Entidad varchar(255),
    NumAutoriza varchar(255),
    CuentaPago varchar(255),
    FechaVctoTarjeta varchar(100),
    PropietarioTarjeta varchar(255),
    FechaVctoDocto datetime,
    RutComprador varchar(255),
    RutGirador varchar(255),
    MonedaPago varchar(255),
    MontoPago varchar(255),
    ParidadPago varchar(255),
    ValorGenerico varchar(255),
    LineaTipo decimal(18,6)
)
GO
CREATE TABLE gen_documentov (
    Empresa varchar(255),
    TipoDocto varchar(255),
    Correlativo bigint,
    Nombre varchar(255),
    Orden decimal(18,6),
    Factor bigint,
    Monto varchar(255),
    MontoIngreso varchar(255),
    Ajuste varchar(255),
    AjusteIngreso varchar(255),
    Texto varchar(255),
    Porcentaje decimal(18,6),
    MontoBimoneda varchar(255),
    AjusteBimoneda varchar(255)
)

GO
-- ===== Part 033 (POS business core): the auxiliary-account sequences that the company parameters read =====
CREATE TABLE con_secaux (
    Empresa varchar(10) NOT NULL,
    Tipo varchar(20) NOT NULL,
    Secuencia int,
    Ind_Codigo_Valor char(1),
    Titulo varchar(50),
    Codigo_Valor varchar(50)
)
GO
-- Part 033: the payment terms (gen_pagoVENTAS / gen_pagoCOMPRAS rows) carry their currency and kind
ALTER TABLE gen_tabcod ADD Moneda varchar(10)
GO
ALTER TABLE gen_tabcod ADD RelacionTipo1 varchar(50)
GO
-- Part 033: the re-issue permission that the company parameters read from the security database
CREATE TABLE security.seg_permiso (
    sistema varchar(20) NOT NULL,
    componente varchar(50) NOT NULL,
    empresa varchar(10) NOT NULL,
    usr varchar(20) NOT NULL,
    permisos varchar(10),
    parametro varchar(255),
    PRIMARY KEY (sistema, componente, empresa, usr)
)
GO
-- Part 033: the accounting opening date that the company parameters read
CREATE TABLE con_enccom (
    Empresa varchar(10) NOT NULL,
    Proceso varchar(20) NOT NULL,
    Fecha datetime
)
GO
-- ===== Part 007 (DocumentoDetalle): the columns that its report queries read besides those above =====
ALTER TABLE tipodocumento ADD EsPrevio char(1)
ALTER TABLE tipodocumento ADD LargoDocumento int
ALTER TABLE producto ADD Tipo varchar(20)
ALTER TABLE producto ADD SubTipo varchar(20)
ALTER TABLE producto ADD Procedencia varchar(20)
ALTER TABLE producto ADD LoteCompra char(1)
ALTER TABLE producto ADD LoteProduccion char(1)
ALTER TABLE documentod ADD Proceso varchar(20)
GO
-- ===== Part 043 (GenArchivoRep, DAOT files): the Peru identity and person-type analyses of an account =====
ALTER TABLE ctacte ADD AnalisisCtaCte1 varchar(20)
ALTER TABLE ctacte ADD AnalisisCtaCte2 varchar(20)
ALTER TABLE ctacte ADD AnalisisCtaCte3 varchar(20)
GO
-- ===== Part 044 (ImportacionCompras): the numbering per system, class and period; the integrator's answer per
-- document; the acceptance date and origin that the import writes on a document; the product columns that
-- DocumentoDC.SelectProductoServicio reads =====
CREATE TABLE TipoCorrelativo (
    Empresa varchar(10) NOT NULL,
    Concepto varchar(30) NOT NULL,
    Tipo_Foliacion varchar(10) NOT NULL,
    Periodo varchar(10) NOT NULL,
    Correlativo int NULL
)
GO
CREATE TABLE IntegracionDoctosBAT (
    Empresa varchar(10) NOT NULL,
    TipoDocto varchar(30) NOT NULL,
    Correlativo int NULL,
    Numero varchar(30) NULL,
    Estado varchar(20) NULL,
    Error char(1) NULL,
    Mensaje varchar(1000) NULL,
    Fecha datetime NULL
)
GO
ALTER TABLE documento ADD FechaAceptacion datetime
ALTER TABLE documento ADD Origen varchar(50)
ALTER TABLE documento ADD Origen_Glosa varchar(200)
ALTER TABLE producto ADD Aux_Valor1 varchar(50)
ALTER TABLE producto ADD Aux_Valor2 varchar(50)
ALTER TABLE producto ADD Aux_Valor3 varchar(50)
ALTER TABLE producto ADD Aux_Valor4 varchar(50)
ALTER TABLE producto ADD Aux_Valor5 varchar(50)
ALTER TABLE producto ADD Aux_Valor6 varchar(50)
ALTER TABLE producto ADD Aux_Valor7 varchar(50)
ALTER TABLE producto ADD Aux_Valor8 varchar(50)
ALTER TABLE producto ADD Aux_Valor9 varchar(50)
ALTER TABLE producto ADD Aux_Valor10 varchar(50)
ALTER TABLE producto ADD Aux_Valor11 varchar(50)
ALTER TABLE producto ADD Aux_Valor12 varchar(50)
ALTER TABLE producto ADD Aux_Valor13 varchar(50)
ALTER TABLE producto ADD Aux_Valor14 varchar(50)
ALTER TABLE producto ADD Aux_Valor15 varchar(50)
ALTER TABLE producto ADD Aux_Valor16 varchar(50)
ALTER TABLE producto ADD Aux_Valor17 varchar(50)
ALTER TABLE producto ADD Aux_Valor18 varchar(50)
ALTER TABLE producto ADD Aux_Valor19 varchar(50)
ALTER TABLE producto ADD Aux_Valor20 varchar(50)
ALTER TABLE producto ADD Valor1 float
ALTER TABLE producto ADD Valor2 float
ALTER TABLE producto ADD Valor3 float
ALTER TABLE producto ADD Valor4 float
ALTER TABLE producto ADD Valor5 float
ALTER TABLE producto ADD Valor6 float
ALTER TABLE producto ADD Valor7 float
ALTER TABLE producto ADD Valor8 float
ALTER TABLE producto ADD Valor9 float
ALTER TABLE producto ADD Valor10 float
ALTER TABLE producto ADD Valor11 float
ALTER TABLE producto ADD Valor12 float
ALTER TABLE producto ADD Valor13 float
ALTER TABLE producto ADD Valor14 float
ALTER TABLE producto ADD Valor15 float
ALTER TABLE producto ADD Valor16 float
ALTER TABLE producto ADD Valor17 float
ALTER TABLE producto ADD Valor18 float
ALTER TABLE producto ADD Valor19 float
ALTER TABLE producto ADD Valor20 float
ALTER TABLE documento ADD ComisionCantidad float
ALTER TABLE documento ADD ComisionLPrecio float
ALTER TABLE documento ADD ComisionMonto float
ALTER TABLE documento ADD Multipagina char(1)
ALTER TABLE documento ADD IdDocto int
ALTER TABLE documento ADD NroImprimir int
ALTER TABLE documento ADD Telefono varchar(30)
ALTER TABLE documento ADD Fax varchar(30)
ALTER TABLE documento ADD Emailc varchar(100)
ALTER TABLE documento ADD BoletaIni varchar(20)
ALTER TABLE documento ADD BoletaFin varchar(20)
ALTER TABLE documento ADD CantAnulados int
ALTER TABLE documento ADD AjusteRedondeo float
ALTER TABLE documento ADD AjusteCondPagoEfectivo float
ALTER TABLE documento ADD FolioReserva varchar(20)
ALTER TABLE documentod ADD FechaModif datetime
ALTER TABLE documentod ADD RFGrupo1 varchar(20)
ALTER TABLE documentod ADD RFGrupo2 varchar(20)
ALTER TABLE documentod ADD RFGrupo3 varchar(20)
ALTER TABLE documentod ADD Estado_Prod varchar(20)
ALTER TABLE documentod ADD Placa varchar(20)
ALTER TABLE documentod ADD Transportista varchar(20)
ALTER TABLE documentod ADD TipoPallet varchar(20)
ALTER TABLE documentod ADD TipoCaja varchar(20)
ALTER TABLE documentod ADD LoteDestino varchar(30)
ALTER TABLE documentod ADD SerieDestino varchar(30)
ALTER TABLE documentod ADD CostoBimoneda float
ALTER TABLE documentod ADD CupBimoneda float
ALTER TABLE documentod ADD CuotaContrato int
ALTER TABLE documentod ADD MontoAsignadoIngreso float
ALTER TABLE documentod ADD TotalRecar float
ALTER TABLE documentod ADD DescProrra float
ALTER TABLE documentod ADD IdTipoDocumento int
ALTER TABLE documentod ADD IdProducto int
ALTER TABLE documentop ADD IdDoctoPag int
ALTER TABLE documentop ADD IdDocto int
ALTER TABLE gen_documentod ADD Receta varchar(30)
GO
-- ===== Part 048 (InyectaDocumentos, Plantilla): the document columns that InyectaDocumento_DA.getDetalleDocumento
-- and getValoresDocumento read besides those above =====
ALTER TABLE documentod ADD IdDocto int
ALTER TABLE documentod ADD IdDoctoDet int
ALTER TABLE documentov ADD AjusteBimoneda float
GO
-- Part 033: the account columns that the POS account read (LoadCtaCte) takes
ALTER TABLE ctacte ADD CodPostal varchar(20)
GO
ALTER TABLE ctacte ADD Comentario1 varchar(255)
GO
ALTER TABLE ctacte ADD Comentario2 varchar(255)
GO
ALTER TABLE ctacte ADD Comentario3 varchar(255)
GO
ALTER TABLE ctacte ADD Comentario4 varchar(255)
GO
ALTER TABLE ctacte ADD ComentarioBloqueo varchar(255)
GO
ALTER TABLE ctacte ADD Ejecutivo varchar(20)
GO
ALTER TABLE ctacte ADD Grupo varchar(20)
GO
ALTER TABLE ctacte ADD ModoEnvio varchar(20)
GO
ALTER TABLE ctacte ADD Moneda varchar(10)
GO
ALTER TABLE ctacte ADD RetrasoCredito int
GO
ALTER TABLE ctacte ADD Tipo varchar(20)
GO
-- ===== Parts 053, 030 (WIntegracion): the account type of a customer's own product codes, that 037 filters by =====
ALTER TABLE RelCtaCteProd ADD TipoCtaCte varchar(20)
GO
