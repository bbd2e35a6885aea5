-- Stored procedures that the code calls and no file holds, each in the plainest form that its
-- caller's use implies.

-- ===== Parts 032 and 037 (POS data layers) =====

-- 037 elvavelPOSDA_Documentos.Exec_SP_copiaIdDoctoComercial runs it after a document is saved
-- and reads nothing back.
CREATE PROCEDURE copiaIdDoctoComercial @Empresa varchar(20), @TipoDocto varchar(20), @Correlativo varchar(20)
AS
BEGIN
    RETURN 0
END
GO

-- 037 Exec_SP_Aprobacion: one row, Resultado 'S' when the check passes, the approval state the
-- document gets, and the message shown. No approval concept is defined here, so the document
-- keeps the state it was saved with.
CREATE PROCEDURE FLXSP_ConceptoAprobacion @Empresa varchar(20), @Usr varchar(50), @TipoDocto varchar(20),
    @Correlativo varchar(20), @Numero varchar(50), @Fecha varchar(30), @CtaCte varchar(50), @DocTotal varchar(30),
    @OutEstado varchar(10), @IngresoDocto varchar(10), @PermisoPC varchar(10), @SysAllowCentraliza varchar(10)
AS
BEGIN
    SELECT 'S' Resultado, @OutEstado EstadoAprobacion, '' Mensaje
END
GO

-- 037 ValidaRut: a row with DigitoVerificador when the code (number, '-', check digit) carries
-- the right module-11 check digit, and none otherwise.
CREATE PROCEDURE SP_DigitoVerificador @Codigo varchar(20)
AS
BEGIN
    DECLARE @Cuerpo varchar(20), @Digito varchar(1), @Suma int, @Factor int, @i int, @Resto int, @Calculado varchar(1)
    SET @Codigo = UPPER(REPLACE(REPLACE(@Codigo, '.', ''), '-', ''))
    SET @Cuerpo = LEFT(@Codigo, LEN(@Codigo) - 1)
    SET @Digito = RIGHT(@Codigo, 1)
    SET @Suma = 0
    SET @Factor = 2
    SET @i = LEN(@Cuerpo)
    WHILE @i > 0
    BEGIN
        SET @Suma = @Suma + CAST(SUBSTRING(@Cuerpo, @i, 1) AS int) * @Factor
        SET @Factor = CASE WHEN @Factor = 7 THEN 2 ELSE @Factor + 1 END
        SET @i = @i - 1
    END
    SET @Resto = 11 - @Suma % 11
    SET @Calculado = CASE @Resto WHEN 11 THEN '0' WHEN 10 THEN 'K' ELSE CAST(@Resto AS varchar(1)) END
    SELECT @Calculado DigitoVerificador WHERE @Calculado = @Digito
END
GO

-- 037 elvavelPOSDA_TipoDocto.Ejecuta_GenDocLpDD (WIntegracion, one document per provider): one
-- row per pending line of the listed origin documents, with the provider of its product (the
-- predetermined one in RelCtaCteProd, '' when none) and Doc numbering the providers from 1.
CREATE PROCEDURE SP_GenDocLp_DD @Empresa varchar(20), @Origen varchar(20), @Destino varchar(20), @Corr varchar(8000), @Fec varchar(10)
AS
BEGIN
    SELECT DENSE_RANK() OVER (ORDER BY COALESCE(r.CtaCte, '')) Doc, COALESCE(r.CtaCte, '') Prov,
        d.TipoDocto TipoDoctoOrigen, d.Correlativo CorrelativoOrigen, h.Numero NumeroOrigen,
        d.Secuencia SecuenciaOrigen, d.Producto, d.Cantidad - d.CantidadAsignada Saldo
    FROM DocumentoD d
    INNER JOIN Documento h ON h.Empresa = d.Empresa AND h.TipoDocto = d.TipoDocto AND h.Correlativo = d.Correlativo
    LEFT JOIN RelCtaCteProd r ON r.Empresa = d.Empresa AND r.Producto = d.Producto AND r.Predeterminado = 'S'
    WHERE d.Empresa = @Empresa AND d.TipoDocto = @Origen AND d.Secuencia > 0 AND d.Cantidad > d.CantidadAsignada
        AND ',' + @Corr + ',' LIKE '%,' + CAST(d.Correlativo AS varchar(20)) + ',%'
    ORDER BY Doc, d.Correlativo, d.Secuencia
END
GO

-- 032 LoadStockPA (stock query grid): the stock of the products, warehouses and locations that
-- match the patterns. The later arguments choose columns of the grid that it does not need.
CREATE PROCEDURE sp_ConsultaStock @Empresa varchar(20), @Producto varchar(100), @Descripcion varchar(100),
    @Bodega varchar(100), @Ubicacion varchar(100), @Fecha varchar(30), @IdLisPrecio int, @Agrupacion varchar(50),
    @PorLote varchar(1), @Lote varchar(100) = '%', @Alternativo varchar(1) = 'N', @ProductoAlt varchar(100) = '',
    @UnidadF varchar(1) = 'N', @CtaCte varchar(50) = ''
AS
BEGIN
    SELECT Producto, DescProducto Descripcion, Bodega, Ubicacion, Stock
    FROM StockProducto1
    WHERE Empresa = @Empresa AND Producto LIKE @Producto AND DescProducto LIKE @Descripcion
        AND Bodega LIKE @Bodega AND COALESCE(Ubicacion, '') LIKE @Ubicacion AND Stock <> 0
    ORDER BY Producto, Bodega, Ubicacion
END
GO

-- 032 LoadStockPA with SinStock: the matching products that have no stock.
CREATE PROCEDURE SP_consultaProdSinStock @Empresa varchar(20), @Producto varchar(100), @Descripcion varchar(100),
    @Bodega varchar(100), @Ubicacion varchar(100), @Fecha varchar(30), @IdLisPrecio int, @Agrupacion varchar(50),
    @PorLote varchar(1), @Lote varchar(100) = '%', @Alternativo varchar(1) = 'N', @ProductoAlt varchar(100) = '',
    @UnidadF varchar(1) = 'N', @CtaCte varchar(50) = ''
AS
BEGIN
    SELECT p.Producto, p.Glosa Descripcion, '' Bodega, '' Ubicacion, 0 Stock
    FROM Producto p
    WHERE p.Empresa = @Empresa AND p.Producto LIKE @Producto AND p.Glosa LIKE @Descripcion
        AND NOT EXISTS (SELECT 1 FROM StockProducto1 s WHERE s.Empresa = p.Empresa AND s.Producto = p.Producto AND s.Stock > 0)
    ORDER BY p.Producto
END
GO
