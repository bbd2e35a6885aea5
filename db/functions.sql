-- Scalar functions that the code calls and no file holds, each in the plainest form that its
-- callers imply.

-- ===== Part 007 (DocumentoDetalle): the margin reports =====

-- How many document types a type comes from: the relations naming it as destination (other than
-- the '*' ones). DBTable.13 and DBTable.10 spell the same test out inline.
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

-- The cost of a virtual kit in one document: its lines' cost times quantity, as DBTable.12 takes
-- a kit line's cost.
CREATE FUNCTION raltaren.COSTOPRODKIT (@Empresa varchar(20), @TipoDocto varchar(50), @Correlativo int, @Producto varchar(50))
RETURNS decimal(18,4)
AS
BEGIN
    RETURN (SELECT COALESCE(SUM(Costo * Cantidad), 0) FROM dbo.documentod
            WHERE Empresa = @Empresa AND TipoDocto = @TipoDocto AND Correlativo = @Correlativo AND Producto = @Producto)
END
GO
