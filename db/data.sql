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
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, FolioClase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, FactorMonto, FactorInventario,
    CentroCosto, ProdCentroCosto, Vendedor, Comprador, Local, Zona, DoctoPropio)
VALUES ('01', 'FACTURA COMPRA', 'Factura de compra', 'COMPRAS', 'Factura (c)', 'FOLIO COMPRAS', 'N', 'S', 'PROVEEDOR', 1, -1, 1, 'N', 'N', 'N', 'S', 'S', 'N', 'N')
-- Busca_Atrib_docto reads these flags as text: a type that leaves them NULL uses none of them.
UPDATE tipodocumento SET CentroCosto = COALESCE(CentroCosto, 'N'), ProdCentroCosto = COALESCE(ProdCentroCosto, 'N'), Vendedor = COALESCE(Vendedor, 'N'),
    Comprador = COALESCE(Comprador, 'N'), Local = COALESCE(Local, 'N'), Zona = COALESCE(Zona, 'N'), DoctoPropio = COALESCE(DoctoPropio, 'N') WHERE Empresa = '01'
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'FACTURA', '*', 'rw')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'OC', '*', 'rw')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'FACTURA COMPRA', '*', 'rw')
INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES ('01', 'FACTURA COMPRA', 'PRODUCTO')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, Local, PeriodoLibro, Neto, SubTotal, Total, Vigencia, NroMensaje)
VALUES ('01', 'FACTURA COMPRA', '1001', 1, '2026-03-10', 'P001', 'PROVEEDOR', 'L01', '202603', 1000, 1000, 1190, 'S', 0)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad) VALUES ('01', 'FACTURA COMPRA', 1, 1, 1, 'P001', 10)
UPDATE producto SET Familia = 'GENERAL' WHERE Empresa = '01' AND Producto = 'P001' AND Familia IS NULL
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
-- ===== Part 043 (GenArchivoRep): open period, settings, Peru analyses, DAOT document types and formulas,
-- an opening stock, two purchases and a sale of the costed product P001 =====
UPDATE gen_tabcod SET Texto = 'S' WHERE Empresa = '01' AND Tipo = 'CONFIG.PERIODO'
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1) VALUES ('01', 'CONFIG.CONTAB', 'MESPERIODO', 'Mes de inicio del periodo', 1)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.COMERCIAL', 'COSTEOBODEGA', 'Costeo por bodega', 'N')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto, Valor1) VALUES ('01', 'CONFIG.IMPUESTO', '1', 'IGV', 'IGV', 18)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'AnalisisCtaCte1', 'Tipo de documento de identidad', 'GEN_TIPOIDENTIDAD')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.TABDOC', 'AnalisisCtaCte3', 'Tipo de persona', 'GEN_TIPOPERSONA')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'GEN_TIPOIDENTIDAD', '6', 'RUC')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'GEN_TIPOPERSONA', '02', 'Persona juridica')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto2) VALUES ('01', 'GEN_TIPDOCFOR', '01', 'FACTURA COMPRA', 'DAOT_COSTOS')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto2) VALUES ('01', 'GEN_TIPDOCFOR', '02', 'FACTURA', 'DAOT_INGRESOS')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Nemotecnico) VALUES ('01', 'DAOT_COSTOS', 'TOTAL', 'TOTAL')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Nemotecnico) VALUES ('01', 'DAOT_INGRESOS', 'TOTAL', 'TOTAL')
INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Orden, Factor) VALUES ('01', 'FACTURA COMPRA', 'NETO', 1, 1)
INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Orden, Factor) VALUES ('01', 'FACTURA COMPRA', 'TOTAL', 2, 1)
INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Orden, Factor) VALUES ('01', 'FACTURA', 'TOTAL', 1, 1)
UPDATE ctacte SET AnalisisCtaCte1 = '6', AnalisisCtaCte2 = '02', AnalisisCtaCte3 = '02', Codlegal = '20100070970' WHERE Empresa = '01' AND CtaCte = 'P001'
UPDATE ctacte SET AnalisisCtaCte1 = '6', AnalisisCtaCte2 = '02', AnalisisCtaCte3 = '02', Codlegal = '20500000001' WHERE Empresa = '01' AND CtaCte = 'C001'
UPDATE producto SET Costeable = 'S' WHERE Empresa = '01' AND Producto = 'P001'
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, CorrelativoActual, FactorMonto, FactorInventario)
VALUES ('01', 'APERTURA', 'Apertura de inventario', 'INVENTARIO', 'Apertura (i)', 1, 0, 1)
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, Bodega, Aprobacion, Vigencia)
VALUES ('01', 'APERTURA', '1', 4300, '2026-01-01', '', 'B01', 'S', 'S')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, Bodega, Aprobacion, Vigencia)
VALUES ('01', 'FACTURA COMPRA', '4301', 4301, '2026-02-10', 'P001', 'B01', 'S', 'S')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, Bodega, Aprobacion, Vigencia)
VALUES ('01', 'FACTURA COMPRA', '4302', 4302, '2026-03-15', 'P001', 'B01', 'S', 'S')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, Bodega, Aprobacion, Vigencia)
VALUES ('01', 'FACTURA', '4303', 4303, '2026-04-05', 'C001', 'B01', 'S', 'S')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, FactorInventario, Fecha, Vigente)
VALUES ('01', 'APERTURA', 4300, 1, 1, 'P001', 10, 140, 140, '140', 'B01', 1, '2026-01-01', 'S')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, FactorInventario, Fecha, Vigente)
VALUES ('01', 'FACTURA COMPRA', 4301, 1, 1, 'P001', 30, 150, 150, '147.5', 'B01', 1, '2026-02-10', 'S')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, FactorInventario, Fecha, Vigente)
VALUES ('01', 'FACTURA COMPRA', 4302, 1, 1, 'P001', 10, 160, 160, '150', 'B01', 1, '2026-03-15', 'S')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, FactorInventario, Fecha, Vigente)
VALUES ('01', 'FACTURA', 4303, 1, 1, 'P001', 20, 400, 150, '150', 'B01', -1, '2026-04-05', 'S')
INSERT INTO documentov (Empresa, TipoDocto, Correlativo, Nombre, Monto) VALUES ('01', 'FACTURA COMPRA', 4301, 'TOTAL', 4500)
INSERT INTO documentov (Empresa, TipoDocto, Correlativo, Nombre, Monto) VALUES ('01', 'FACTURA COMPRA', 4302, 'TOTAL', 1600)
INSERT INTO documentov (Empresa, TipoDocto, Correlativo, Nombre, Monto) VALUES ('01', 'FACTURA', 4303, 'TOTAL', 8000)
GO
-- ===== Part 044 (ImportacionCompras): the import settings of company 01 (differences, the invoice and service
-- definitions: Descripcion = DTE, Texto = order type, Texto2 = type generated, Texto3 = payment, Texto4 = purchase
-- type, Texto5 = classification; a supplier's account is its RUT), the products of the generated lines, the payment term, a supplier with an
-- approved purchase order, the numbering of purchases for the open period =====
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'IMP.COM.PARAMETROS', 'DIFERENCIA.PARIDAD', 'Diferencia por paridad', '10')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'IMP.COM.PARAMETROS', 'DIFERENCIA.AJUSTE', 'Diferencia por ajuste', '5')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto, Texto1, Texto2, Texto3, Texto4, Texto5, Valor1) VALUES ('01', 'IMP.COM.FACTURA', '1', '33', 'OC', '', 'FACTURA COMPRA', 'CONTADO', 'DEL GIRO', '1', 0)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto, Texto1, Texto2, Texto3, Texto4, Texto5, Valor1) VALUES ('01', 'IMP.COM.SERVICIOS', '1', '33', '', '', 'FACTURA COMPRA', 'CONTADO', 'DEL GIRO', '1', 0)
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'IMP.COM.RUT_EXCEP', '(AFECTO)', 'Producto afecto', 'P001')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'IMP.COM.RUT_EXCEP', '(EXENTO)', 'Producto exento', 'P001')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1, Valor4) VALUES ('01', 'GEN_PAGOCOMPRAS', 'CONTADO', 'Contado', 30, 0)
UPDATE tipodocumento SET vigente = 'S' WHERE Empresa = '01' AND vigente IS NULL
UPDATE tipodocumento SET LargoSerie = COALESCE(LargoSerie, 0), LargoNumero = COALESCE(LargoNumero, 0), FactorMontoProyectado = COALESCE(FactorMontoProyectado, 0), FactorInvProyectado = COALESCE(FactorInvProyectado, 0) WHERE Empresa = '01'
INSERT INTO ctacte (Empresa, TipoCtaCte, CtaCte, IdCtaCte, RazonSocial, Rut, Codlegal, Vigencia) VALUES ('01', 'PROVEEDOR', '76123456-7', 3, 'Proveedor Dos Ltda.', '76.123.456-7', '76.123.456-7', 'S')
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Proveedor, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, Emitido, PeriodoLibro, FactorMonto)
VALUES ('01', 'OC', '76123456-7', '1', 1, '2026-12-01', '76123456-7', '76123456-7', 'PROVEEDOR', 'PESO', 1, 100000, 100000, 119000, 'S', 'S', 'S', '202612', 1)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, SubTotal, Impuesto, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'OC', 1, 1, 1, 'P001', 10, 10000, 100000, 19000, 100000, 119000, 0, 0, 'S', '2026-12-01')
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES ('01', 'OC', 1, 1, 'CONTADO', 'S', '2026-12-01', 119000, 119000)
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Proveedor, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, Emitido, PeriodoLibro, FactorMonto)
VALUES ('01', 'OC', '76123456-7', '2', 2, '2026-12-02', '76123456-7', '76123456-7', 'PROVEEDOR', 'PESO', 1, 50000, 50000, 59500, 'S', 'S', 'S', '202612', 1)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, SubTotal, Impuesto, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'OC', 2, 1, 1, 'P001', 3, 10000, 30000, 5700, 30000, 30000, 0, 0, 'S', '2026-12-02')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, SubTotal, Impuesto, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'OC', 2, 2, 2, 'P001', 2, 10000, 20000, 3800, 20000, 20000, 0, 0, 'S', '2026-12-02')
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES ('01', 'OC', 2, 1, 'CONTADO', 'S', '2026-12-02', 59500, 59500)
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Proveedor, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, Emitido, PeriodoLibro, FactorMonto)
VALUES ('01', 'OC', '76123456-7', '3', 3, '2026-12-03', '76123456-7', '76123456-7', 'PROVEEDOR', 'PESO', 1, 40000, 40000, 47600, 'S', 'S', 'S', '202612', 1)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, SubTotal, Impuesto, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'OC', 3, 1, 1, 'P001', 4, 10000, 40000, 7600, 40000, 40000, 0, 0, 'S', '2026-12-03')
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES ('01', 'OC', 3, 1, 'CONTADO', 'S', '2026-12-03', 47600, 47600)
UPDATE tipodocumento SET CorrelativoActual = 3 WHERE Empresa = '01' AND TipoDocto = 'OC'
INSERT INTO TipoCorrelativo (Empresa, Concepto, Tipo_Foliacion, Periodo, Correlativo) VALUES ('01', 'COMPRAS', 'C', '202612', 0)
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'FACTURA COMPRA', 'ADMIN', 'RW')
GO
-- ===== Part 033 (POS business core): what the company parameters of 01 need before a POS document is read or saved =====
-- second currency, the customers' auxiliary-account sequence, the accounting opening and the line and header analyses
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES ('01', 'CONFIG.CONTAB', 'BIMONEDA', 'Bimoneda', 'PESO')
INSERT INTO con_secaux (Empresa, Tipo, Secuencia, Ind_Codigo_Valor, Titulo, Codigo_Valor) VALUES ('01', 'CLIENTE', 1, 'C', 'Cliente', 'CLIENTE')
INSERT INTO con_enccom (Empresa, Proceso, Fecha) VALUES ('01', 'APERTURA', '2026-01-01')
-- the POS type read takes each formula's validity dates as dates, so the formulas of 01 get open dates
UPDATE TipoDocumentoFormula SET FechaInicio = '1900-01-01', FechaFin = '2099-12-31' WHERE Empresa = '01' AND FechaInicio IS NULL
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES ('01', 'CONFIG.TABDOC', 'Analisis1', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis2', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis3', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis4', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis5', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis6', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis7', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis8', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis9', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis10', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis11', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis12', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis13', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis14', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis15', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis16', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis17', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis18', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis19', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis20', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis21', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis22', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis23', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis24', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis25', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis26', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis27', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis28', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis29', 'N'), ('01', 'CONFIG.TABDOC', 'Analisis30', 'N')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES ('01', 'CONFIG.TABDOC', 'AnalisisE1', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE2', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE3', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE4', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE5', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE6', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE7', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE8', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE9', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE10', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE11', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE12', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE13', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE14', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE15', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE16', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE17', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE18', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE19', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE20', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE21', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE22', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE23', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE24', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE25', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE26', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE27', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE28', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE29', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE30', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE31', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE32', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE33', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE34', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE35', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE36', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE37', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE38', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE39', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE40', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE41', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE42', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE43', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE44', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE45', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE46', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE47', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE48', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE49', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE50', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE51', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE52', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE53', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE54', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE55', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE56', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE57', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE58', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE59', 'N'), ('01', 'CONFIG.TABDOC', 'AnalisisE60', 'N')
GO
-- ===== Part 049 (Stock Producto): a second warehouse, an inactive product with lot, serial and location, and a
-- minimum stock for P001 in B01 (the stock reports read documentod, producto and prodbodegas) =====
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('01', 'FLEX_BODEGAS', 'B02', 'Bodega sucursal')
INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales, Serie) VALUES ('01', 'P002', 'Producto no vigente', 'PRODUCTO', 'N', 'UN', 0, 'S-0001')
INSERT INTO ProdBodegas (Empresa, Bodega, Producto, Stockminimo) VALUES ('01', 'B01', 'P001', 50)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, Ubicacion, Lote, Serie, FactorInventario, Fecha, Vigente)
VALUES ('01', 'APERTURA', 4300, 2, 2, 'P002', 5, 100, 100, '100', 'B02', 'U1', 'L1', 'S-0001', 1, '2026-01-01', 'S')
GO
-- ===== Parts 053, 030 (WIntegracion, follow-up document generator): a sales order
-- type and its follow-up dispatch note (TipoDocumentoRel, the product types both take), a second customer, three
-- pending sales orders =====
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, AsignaNumero, DoctoPropio,
    FactorMonto, FactorMontoProyectado, FactorInventario, FactorInvProyectado, LargoNumero, LargoSerie, Aprobacion, vigente, DetalleSimple)
VALUES ('01', 'NOTA VENTA', 'Nota de venta', 'VENTAS', 'Nota de venta', 'S', 'N', 'CLIENTE', 3, 'S', 'N', 0, 0, 0, 0, 0, 0, 'S', 'S', 'N')
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, AsignaNumero, DoctoPropio,
    FactorMonto, FactorMontoProyectado, FactorInventario, FactorInvProyectado, LargoNumero, LargoSerie, Aprobacion, vigente, DetalleSimple)
VALUES ('01', 'GUIA DESPACHO', 'Guia de despacho', 'VENTAS', 'Guia', 'S', 'N', 'CLIENTE', 0, 'S', 'N', 0, 0, 0, 0, 0, 0, 'S', 'S', 'N')
INSERT INTO TipoDocumentoRel (Empresa, TipoDoctoOrigen, TipoDoctoDestino) VALUES ('01', 'NOTA VENTA', 'GUIA DESPACHO')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'NOTA VENTA', '*', 'rw')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'GUIA DESPACHO', '*', 'rw')
INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES ('01', 'NOTA VENTA', 'PRODUCTO')
INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES ('01', 'GUIA DESPACHO', 'PRODUCTO')
INSERT INTO ctacte (Empresa, TipoCtaCte, CtaCte, IdCtaCte, RazonSocial, Rut, Codlegal, Vigencia) VALUES ('01', 'CLIENTE', 'C002', 4, 'Cliente Dos Ltda.', '33333333-3', '33333333-3', 'S')
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Cliente, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, PeriodoLibro, FactorMonto)
VALUES ('01', 'NOTA VENTA', 'C001', '1', 1, '2026-12-01', 'C001', 'C001', 'CLIENTE', 'PESO', 1, 10000, 10000, 10000, 'S', 'S', '202612', 0)
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Cliente, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, PeriodoLibro, FactorMonto)
VALUES ('01', 'NOTA VENTA', 'C001', '2', 2, '2026-12-05', 'C001', 'C001', 'CLIENTE', 'PESO', 1, 6000, 6000, 6000, 'S', 'S', '202612', 0)
INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Cliente, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, PeriodoLibro, FactorMonto)
VALUES ('01', 'NOTA VENTA', 'C002', '3', 3, '2026-12-10', 'C002', 'C002', 'CLIENTE', 'PESO', 1, 4000, 4000, 4000, 'S', 'S', '202612', 0)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, Precio, SubTotal, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'NOTA VENTA', 1, 1, 1, 'P001', 'UN', 10, 10, 1000, 10000, 10000, 10000, 0, 0, 'S', '2026-12-01')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, Precio, SubTotal, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'NOTA VENTA', 2, 1, 1, 'P001', 'UN', 6, 6, 1000, 6000, 6000, 6000, 0, 0, 'S', '2026-12-05')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, Precio, SubTotal, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha)
VALUES ('01', 'NOTA VENTA', 3, 1, 1, 'P001', 'UN', 4, 4, 1000, 4000, 4000, 4000, 0, 0, 'S', '2026-12-10')
UPDATE documentod SET PrecioIngreso = Precio, SubTotalIngreso = SubTotal, NetoIngreso = Neto, TotalIngreso = Total WHERE Empresa = '01' AND TipoDocto = 'NOTA VENTA'
UPDATE documento SET SubTotalIngreso = SubTotal, NetoIngreso = Neto, TotalIngreso = Total WHERE Empresa = '01' AND TipoDocto = 'NOTA VENTA'
GO
-- ===== Part 007 (DocumentoDetalle): an inventory count that its Toma Inventario, Secuencia Documentos
-- (an issued type) and Saldo de Documentos (a projected quantity still pending) reports select =====
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, FolioClase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, Emision,
    FactorMonto, FactorMontoProyectado, FactorInventario, FactorInvProyectado, LargoNumero, LargoSerie, CentroCosto, ProdCentroCosto, Vendedor, Comprador, Local, Zona, DoctoPropio)
VALUES ('01', 'TOMA INVENTARIO', 'Toma de inventario', 'INVENTARIO', 'Toma (i)', 'FOLIO INVENTARIO', 'N', 'N', '', 1, 'S', 0, 0, 0, 1, 0, 0, 'N', 'N', 'N', 'N', 'N', 'N', 'S')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'TOMA INVENTARIO', '*', 'rw')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, Local, PeriodoLibro, Neto, SubTotal, Total, Vigencia, NroMensaje)
VALUES ('01', 'TOMA INVENTARIO', '1', 1, '2026-04-30', 'L01', '202604', 0, 0, 0, 'S', 0)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, CantidadAsignada, FactorInventario, FactorInvProyectado, Costo, Vigente, Fecha)
VALUES ('01', 'TOMA INVENTARIO', 1, 1, 1, 'P001', 12, 0, 0, 1, 500, 'S', '2026-04-30')
-- and a production order (line 1 the product made, line 2 what it consumes) for Consumos Detallado por Orden
INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, FolioClase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual,
    FactorMonto, FactorMontoProyectado, FactorInventario, FactorInvProyectado, LargoNumero, LargoSerie, CentroCosto, ProdCentroCosto, Vendedor, Comprador, Local, Zona, DoctoPropio)
VALUES ('01', 'ORDEN PRODUCCION', 'Orden de produccion', 'PRODUCCION', 'Orden de Producción (p)', 'FOLIO PRODUCCION', 'N', 'N', '', 1, 0, 0, 0, 0, 0, 0, 'N', 'N', 'N', 'N', 'N', 'N', 'S')
INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', 'ORDEN PRODUCCION', '*', 'rw')
INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, Local, PeriodoLibro, Neto, SubTotal, Total, Vigencia, NroMensaje)
VALUES ('01', 'ORDEN PRODUCCION', '1', 1, '2026-05-15', 'L01', '202605', 0, 0, 0, 'S', 0)
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, CantidadAsignada, Precio, Costo, Vigente, Fecha)
VALUES ('01', 'ORDEN PRODUCCION', 1, 1, 1, 'P001', 5, 5, 500, 500, 'S', '2026-05-15')
INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, CantidadAsignada, Precio, Costo, Vigente, Fecha)
VALUES ('01', 'ORDEN PRODUCCION', 1, 2, 2, 'P001', 10, 8, 100, 100, 'S', '2026-05-15')
GO
