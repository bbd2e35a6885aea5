-- Scalar functions that the code calls and no file holds, each in the plainest form that its
-- callers imply.

-- ===== Part 007 (DocumentoDetalle): the margin reports =====

-- How many document types a type comes from: the relations naming it as destination (other than
-- the '*' ones). DBTable.MargenClientes and DBTable.ConsumoOrden spell the same test out inline.
CREATE FUNCTION raltaren.DOCTORELDESTINO (@Empresa varchar(20), @TipoDocto varchar(50))
RETURNS int
AS
BEGIN
    RETURN (SELECT COUNT(*) FROM dbo.TipoDocumentoRel
            WHERE Empresa = @Empresa AND TipoDoctoDestino = @TipoDocto AND TipoDoctoOrigen <> '*')
END
GO

-- How many document types a type goes on to: the relations naming it as origin (other than the
-- '*' ones).
CREATE FUNCTION raltaren.DOCTORELORIGEN (@Empresa varchar(20), @TipoDocto varchar(50))
RETURNS int
AS
BEGIN
    RETURN (SELECT COUNT(*) FROM dbo.TipoDocumentoRel
            WHERE Empresa = @Empresa AND TipoDoctoOrigen = @TipoDocto AND TipoDoctoDestino <> '*')
END
GO

-- The cost of a virtual kit in one document: its lines' cost times quantity, as
-- DBTable.DocumentosValorizado takes a kit line's cost.
CREATE FUNCTION raltaren.COSTOPRODKIT (@Empresa varchar(20), @TipoDocto varchar(50), @Correlativo int, @Producto varchar(50))
RETURNS decimal(18,4)
AS
BEGIN
    RETURN (SELECT COALESCE(SUM(Costo * Cantidad), 0) FROM dbo.documentod
            WHERE Empresa = @Empresa AND TipoDocto = @TipoDocto AND Correlativo = @Correlativo AND Producto = @Producto)
END
GO

-- An amount of a product without the taxes it carries, rounded to the currency's decimals
-- (GEN_MONEDA Valor2). DBTable.AnalisisMargen, .MargenKit and .MargenClientes take it from a
-- tax-included line's subtotal, so that the line's global discount is its total less its
-- subtotal without tax, as for other types. The taxes are the CONFIG.IMPUESTO rows in Codigo
-- order; the product carries tax slot n when its Factor<n> is not 0 (as DBCAlc reads
-- Prod_Factor).
CREATE FUNCTION raltaren.IMPPROD (@Empresa varchar(20), @Producto varchar(50), @Moneda varchar(50), @Monto decimal(18,4))
RETURNS decimal(18,4)
AS
BEGIN
    DECLARE @Tasa decimal(18,6)
    SELECT @Tasa = COALESCE(SUM(i.Valor1), 0) / 100.0
      FROM dbo.gen_tabcod i, dbo.producto p
     WHERE i.Empresa = @Empresa AND i.Tipo = 'CONFIG.IMPUESTO' AND p.Empresa = @Empresa AND p.Producto = @Producto
       AND CASE (SELECT COUNT(*) FROM dbo.gen_tabcod s WHERE s.Empresa = @Empresa AND s.Tipo = 'CONFIG.IMPUESTO' AND s.Codigo <= i.Codigo)
           WHEN 1 THEN p.Factor1 WHEN 2 THEN p.Factor2 WHEN 3 THEN p.Factor3 WHEN 4 THEN p.Factor4 WHEN 5 THEN p.Factor5
           WHEN 6 THEN p.Factor6 WHEN 7 THEN p.Factor7 WHEN 8 THEN p.Factor8 WHEN 9 THEN p.Factor9 WHEN 10 THEN p.Factor10
           WHEN 11 THEN p.Factor11 WHEN 12 THEN p.Factor12 WHEN 13 THEN p.Factor13 WHEN 14 THEN p.Factor14 WHEN 15 THEN p.Factor15
           WHEN 16 THEN p.Factor16 WHEN 17 THEN p.Factor17 WHEN 18 THEN p.Factor18 WHEN 19 THEN p.Factor19 WHEN 20 THEN p.Factor20 END <> 0
    RETURN ROUND(@Monto / (1 + @Tasa),
                 COALESCE((SELECT Valor2 FROM dbo.gen_tabcod WHERE Empresa = @Empresa AND Tipo = 'GEN_MONEDA' AND Codigo = @Moneda), 0))
END
GO

-- How many sales return types (class 'Devolucion (v)', no amount factor) name a type as their
-- associated document type. DBTable.AnalisisMargen counts such a return's quantity and cost
-- itself, so the associated type's lines leave theirs out when this is not 0.
CREATE FUNCTION raltaren.DOCTOMV (@Empresa varchar(20), @TipoDocto varchar(50))
RETURNS int
AS
BEGIN
    RETURN (SELECT COUNT(*) FROM dbo.tipodocumento
            WHERE Empresa = @Empresa AND TipoDoctoAsociado = @TipoDocto AND Clase = 'Devolucion (v)' AND FactorMonto = 0)
END
GO
