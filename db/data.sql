-- Rows that the programs need to start and their jobs need to run at all (see stubs/SqlServer/README.md).
-- Later parts append their own rows at the end, in a block headed with their name.
INSERT INTO Dual (Dummy) VALUES ('X')
GO
-- Company 01 and its settings.
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'RAZON', 'Razon social', 'Empresa de Prueba S.A.')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'PAIS', 'Pais', 'CHILE')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.COMERCIAL', 'MONEDA.BASE', 'Moneda base', 'PESO')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1) VALUES ('01', 'CONFIG.COMERCIAL', 'DECIMALES.CANTIDAD', 'Decimales de cantidad', 2)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.COMERCIAL', 'CTACTE.CLIENTE', 'Tipo de cuenta de clientes', 'CLIENTE')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.COMERCIAL', 'CTACTE.PROVEEDOR', 'Tipo de cuenta de proveedores', 'PROVEEDOR')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1, Valor2, Valor3) VALUES ('01', 'GEN_MONEDA', 'PESO', 'Peso', 1, 0, 2)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1, Valor2, Valor3) VALUES ('01', 'GEN_MONEDA', 'DOLAR', 'Dolar', 950, 2, 4)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'BODEGA', 'Tabla de bodegas', 'FLEX_BODEGAS')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'VENDEDOR', 'Tabla de vendedores', 'FLEX_VENDEDORES')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_BODEGAS', 'B01', 'Bodega central')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_VENDEDORES', 'V01', 'Vendedor de prueba')
GO
-- Document types of company 01.
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, FactorMonto, FactorInventario)
VALUES ('01', 'FACTURA', 'Factura de venta', 'VENTAS', 'Factura', 'S', 'N', 'CLIENTE', 0, 1, -1)
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, FactorMonto, FactorInventario)
VALUES ('01', 'OC', 'Orden de compra', 'COMPRAS', 'Orden de Compra', 'N', 'S', 'PROVEEDOR', 0, 1, 0)
GO
INSERT INTO ctacte (Empresa, TipoCtaCte, CtaCte, IdCtaCte, RazonSocial, Rut, Vigencia) VALUES ('01', 'CLIENTE', 'C001', 1, 'Cliente de Prueba', '11111111-1', 'S')
INSERT INTO ctacte (Empresa, TipoCtaCte, CtaCte, IdCtaCte, RazonSocial, Rut, Vigencia) VALUES ('01', 'PROVEEDOR', 'P001', 2, 'Proveedor de Prueba', '22222222-2', 'S')
INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales) VALUES ('01', 'P001', 'Producto de prueba', 'PRODUCTO', 'S', 'UN', 0)
GO
INSERT INTO security.seg_conex (Conecta, Descripcion, Servidor, BaseDatos) VALUES ('01', 'Empresa de Prueba', '127.0.0.1', 'suite')
GO
-- ===== Parts 001/018 (ArchivoRep settings) and 011 (TGenTabCod): base currency of company 01 =====
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto, Valor1) VALUES ('01', 'CONFIG.EMPRESA', 'MONEDA', 'Moneda base', 'PESO', 1)
GO
-- ===== Part 039 (TTipoDocumento.Load reads these lengths and factors as numbers) =====
UPDATE tipodocumento SET LargoSerie = COALESCE(LargoSerie, 0), LargoNumero = COALESCE(LargoNumero, 0), FactorMontoProyectado = COALESCE(FactorMontoProyectado, 0), FactorInvProyectado = COALESCE(FactorInvProyectado, 0) WHERE Empresa = '01'
GO
-- ===== Parts 005/006 (Gen_TabCodBC.GetPeriodosComercial: the open period that 044 lists at start; 2nd char of Texto1 = Comercial) =====
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto1) VALUES ('01', 'CONFIG.PERIODO', '202612', 'Diciembre 2026', 'SS')
GO
-- ===== Part 007 (DocumentoDetalle): the company heading of its reports, its lookup tables, the document types the user may read, one purchase document =====
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'DIRECCION', 'Direccion', 'Av. Principal 100')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'COMUNA', 'Comuna', 'Santiago')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'CIUDAD', 'Ciudad', 'Santiago')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'FONO', 'Telefono', '2 2222 2222')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'CODLEGAL', 'Rut', '99999999-9')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'CODLEGALREP', 'Rut representante', '12345678-5')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'REPLEGAL', 'Representante legal', 'Representante de Prueba')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'GIRO', 'Giro', 'Comercio')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto1) VALUES ('01', 'CONFIG.PERIODO', '202601', 'Enero 2026', 'SS')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'CCosto', 'Tabla de centros de costo', 'FLEX_CCOSTO')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'COMPRADOR', 'Tabla de compradores', 'FLEX_COMPRADORES')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'LOCAL', 'Tabla de locales', 'FLEX_LOCALES')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'ZONA', 'Tabla de zonas', 'FLEX_ZONAS')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_CCOSTO', 'CC01', 'Centro de costo central')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_COMPRADORES', 'CP01', 'Comprador de prueba')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_LOCALES', 'L01', 'Local central')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_ZONAS', 'Z01', 'Zona centro')
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, FolioClase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, FactorMonto, FactorInventario)
VALUES ('01', 'FACTURA COMPRA', 'Factura de compra', 'COMPRAS', 'Factura (c)', 'FOLIO COMPRAS', 'N', 'S', 'PROVEEDOR', 1, -1, 1)
UPDATE tipodocumento SET CentroCosto = COALESCE(CentroCosto, 'N'), ProdCentroCosto = COALESCE(ProdCentroCosto, 'N'), Vendedor = COALESCE(Vendedor, 'N'),
    Comprador = COALESCE(Comprador, 'N'), Local = COALESCE(Local, 'N'), Zona = COALESCE(Zona, 'N'), DoctoPropio = COALESCE(DoctoPropio, 'N') WHERE Empresa = '01'
UPDATE tipodocumento SET Vendedor = 'S', Zona = 'S' WHERE Empresa = '01' AND TipoDocto = 'FACTURA'
UPDATE tipodocumento SET Comprador = 'S', Local = 'S' WHERE Empresa = '01' AND TipoDocto IN ('OC', 'FACTURA COMPRA')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'FACTURA', '*', 'rw')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'OC', '*', 'rw')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'FACTURA COMPRA', '*', 'rw')
INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES ('01', 'FACTURA COMPRA', 'PRODUCTO')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, Local, PeriodoLibro, Neto, SubTotal, Total, Vigencia, NroMensaje)
VALUES ('01', 'FACTURA COMPRA', '1001', 1, '2026-03-10', 2, 'PROVEEDOR', 'L01', '202603', 1000, 1000, 1190, 'S', 0)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad) VALUES ('01', 'FACTURA COMPRA', 1, 1, 1, 'P001', 10)
GO
-- ===== Parts 016, 050 (transaction-annex exporter): company 01 as the annex identifies it =====
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'RAZON', 'Empresa de Prueba S.A.')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'CODLEGAL', '99999999-9')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'DIRECCION', 'Av. Principal 100')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'FONO', '2 2222 2222')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'EMAIL', 'contacto@empresa.example')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'REPLEGAL', '12345678-5')
INSERT INTO raltaren.Gen_TabCod (Empresa, Tipo, Codigo, Texto) VALUES ('01', 'CONFIG.EMPRESA', 'CODLEGALREP', '12345678-5')
GO
