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

-- 037 elvavelPOSDA_TipoDocto.Ejecuta_GenDocLpDD (WIntegracion, "Asignar Proveedor con mejor precio"):
-- the pending lines of the listed origin documents that the destination type takes, in the columns
-- that 037's CargarColeccionProductosSelecPendientes reads (as LoadProductosSelecPendientes gives
-- them), each with the supplier whose price list (ctacte.ListaPrecio) has the lowest price for its
-- product on @Fec (dd-mm-yyyy): Prov, lp and that list's values, '' when no list has the product.
-- TipoDoctoOrigen, CorrelativoOrigen and SecuenciaOrigen are the origin line itself, Bod the origin's
-- warehouse, Precio and PrecioIngreso that price, total (and its Ingreso and Bimoneda forms) the
-- pending quantity at it, and Doc numbers from 1 the documents to generate, one per supplier and
-- warehouse.
CREATE PROCEDURE SP_GenDocLp_DD @Empresa varchar(20), @Origen varchar(20), @Destino varchar(20), @Corr varchar(8000), @Fec varchar(10)
AS
BEGIN
    DECLARE @Fecha datetime
    SET @Fecha = CONVERT(datetime, @Fec, 105)
    SELECT d.*, h.Paridad, h.Numero NumeroOrigen, d.Cantidad - d.CantidadAsignada SaldoOrigen, d.Serie SerieOrigen, d.Lote LoteOrigen,
        p.Glosa Descripcion, p.FechaVcto BFechaVcto, p.Unidad Prod_Unidad, p.Decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, p.Costo Prod_Costo,
        p.PrecioVenta Prod_PrecioVenta, p.UnidadAlt Prod_UnidadAlt, p.FactorAlt Prod_FactorAlt, p.DecimalesAlt Prod_DecimalesAlt, p.Serie Prod_Serie,
        p.Lote Prod_Lote, p.FechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock,
        p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, p.Factor6, p.Factor7, p.Factor8, p.Factor9, p.Factor10,
        p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, p.Factor16, p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.KitVirtual,
        COALESCE(c.CtaCte, '') Prov, COALESCE(c.ListaPrecio, '') lp, COALESCE(h.Bodega, '') Bod,
        COALESCE(v.Valor, 0) LPPrecio, COALESCE(v.Moneda, '') LPMoneda, COALESCE(v.PorcMaxDesc, 0) LPMaxDesc, COALESCE(v.PorcMaxDesc1, 0) LPMaxDesc1,
        COALESCE(v.PorcMaxDesc2, 0) LPMaxDesc2, COALESCE(v.PorcMaxDesc3, 0) LPMaxDesc3, COALESCE(v.PorcMaxDesc4, 0) LPMaxDesc4, COALESCE(v.PorcMaxDesc5, 0) LPMaxDesc5,
        COALESCE(v.Intervalo, 0) Intervalo, COALESCE(v.PorcentajeInt, 0) PorcentajeInt, COALESCE(v.Cantidad, 0) CantidadVol, COALESCE(v.Tipo, '') TipoVol,
        COALESCE(v.ValorC, 0) ValorCVol, COALESCE(v.Tipo, '') TipoTramo, COALESCE(v.TipoTramoDif, '') TipoTramoDif
    INTO #GenDocLp
    FROM DocumentoD d
    INNER JOIN Documento h ON h.Empresa = d.Empresa AND h.TipoDocto = d.TipoDocto AND h.Correlativo = d.Correlativo
    INNER JOIN Producto p ON p.Empresa = d.Empresa AND p.Producto = d.Producto
    INNER JOIN TipoDocumentoProd x ON x.Empresa = d.Empresa AND x.TipoProducto = p.TipoProducto AND x.TipoDocto = @Destino
    LEFT JOIN CtaCte c ON c.Empresa = d.Empresa AND c.TipoCtaCte = 'PROVEEDOR' AND c.CtaCte = (SELECT TOP 1 s.CtaCte FROM CtaCte s
        INNER JOIN ListaPrecio sl ON sl.Empresa = s.Empresa AND sl.LisPrecio = s.ListaPrecio
        INNER JOIN ListaPrecioD sd ON sd.Empresa = sl.Empresa AND sd.IdLisPrecio = sl.IdLisPrecio AND sd.Producto = d.Producto
        WHERE s.Empresa = d.Empresa AND s.TipoCtaCte = 'PROVEEDOR' AND sd.FechaVigencia = (SELECT MAX(w.FechaVigencia) FROM ListaPrecioD w
            WHERE w.Empresa = sd.Empresa AND w.IdLisPrecio = sd.IdLisPrecio AND w.Producto = sd.Producto AND w.FechaVigencia <= @Fecha)
        ORDER BY sd.Valor, s.CtaCte)
    LEFT JOIN ListaPrecio l ON l.Empresa = c.Empresa AND l.LisPrecio = c.ListaPrecio
    LEFT JOIN ListaPrecioD v ON v.Empresa = l.Empresa AND v.IdLisPrecio = l.IdLisPrecio AND v.Producto = d.Producto
        AND v.FechaVigencia = (SELECT MAX(w.FechaVigencia) FROM ListaPrecioD w WHERE w.Empresa = v.Empresa AND w.IdLisPrecio = v.IdLisPrecio
            AND w.Producto = v.Producto AND w.FechaVigencia <= @Fecha)
    WHERE d.Empresa = @Empresa AND d.TipoDocto = @Origen AND d.Secuencia >= 0 AND d.Cantidad > d.CantidadAsignada
        AND ',' + @Corr + ',' LIKE '%,' + CAST(d.Correlativo AS varchar(20)) + ',%'
    UPDATE #GenDocLp SET TipoDoctoOrigen = TipoDocto, CorrelativoOrigen = Correlativo, SecuenciaOrigen = Secuencia,
        Precio = LPPrecio, PrecioIngreso = LPPrecio, Total = SaldoOrigen * LPPrecio, TotalIngreso = SaldoOrigen * LPPrecio, TotalBimoneda = SaldoOrigen * LPPrecio
    SELECT DENSE_RANK() OVER (ORDER BY Prov, Bod) Doc, * FROM #GenDocLp ORDER BY Doc, Correlativo, Linea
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
