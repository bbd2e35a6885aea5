' Builds four SQL fragments for a caller that assembles a grouped query over documents (alias d),
' their detail lines (dd) and their document types (T). The select fragment mixes fixed
' placeholder columns with real columns read through those aliases. The group-by fragment lists
' the non-aggregated real columns. The where and from fragments add a type filter and a left join
' to ctacte. Each fragment starts with a comma, "and" or a space, so the caller must append it
' after text it has already written and must define the d, dd and T aliases itself.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Public Class DBTable


    ''' <summary>
    ''' All four ByRef parameters are overwritten with plain assignment, not appended to, so
    ''' anything the caller put in them before this call is lost. The function sets no return value;
    ''' its results arrive only through the parameters.
    ''' </summary>
    Public Function ArmaSelectSecuenciaDocto(ByRef PsqlSelect As String, ByRef PsqlFrom As String, ByRef PsqlWhere As String, ByRef PsqlGroupBy As String)


        ' Most columns here are constants ('' or 0) under fixed alias names, so they need no GROUP
        ' BY entry. Only D.emitido and the three T columns are read from tables, and each of them
        ' is repeated in the first group-by line.
        PsqlSelect = ",'' proveedor,'' kitvirtual,0 descuento,'' listaprecio,0 valorLP,'' ubicacion,0 Stock,0 Neto,0 DRGlobal,0 costo,0 FMonto,'' TipoLinea,'' VigDocto,'' ProdStockMin,'' ProdStockMax,0 FactorInventario,0 CntRequerida,0 StockP,0 Stock,'' lotecompra ,0 CntdPendiente,0 FactorInvProy,'' CtacteNombre,D.emitido as Emitido, T.LARGONUMERO AS 'T.LargoDocumento', T.LargoSerie as 'T.LargoSerie', T.SerieDocto as 'T.SerieDocto','' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor,'' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD,'' Precio,'' SubTotal "
        PsqlSelect = PsqlSelect & ",'' producto,'' glosa,'' idctacte,0 cantidad,0 precio_costo,0 costo_margen,0 Margen,'' porc_Margen,'' razonsocial "
        PsqlSelect = PsqlSelect & ",'' TipoProducto,'' Familia,'' SubFamilia,'' Tipo,'' SubTipo,'' Procedencia,'' Bodega,'' Bodega2"
        ' Coalesce turns a NULL analysis value into '' so readers get text rather than DBNull. The
        ' aliases contain dots, which is why they are quoted.
        PsqlSelect = PsqlSelect & ",'' 'Documento.analisis','' 'Documento.analisis' " & _
                      ",coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1'  " & _
                      ",coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' " & _
                      ",coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' " & _
                      ",coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' " & _
                      ",coalesce(dd.Analisis1,'') 'Prod.Analisis1' " & _
                      ",coalesce(dd.Analisis2,'') 'Prod.Analisis2' " & _
                      ",coalesce(dd.Analisis3,'') 'Prod.Analisis3' " & _
                      ",coalesce(dd.Analisis4,'') 'Prod.Analisis4'  " & _
                      ",coalesce(dd.Analisis5,'') 'Prod.Analisis5' " & _
                      ",coalesce(dd.Analisis6,'') 'Prod.Analisis6' " & _
                      ",coalesce(dd.Analisis7,'') 'Prod.Analisis7' " & _
                      ",coalesce(dd.Analisis8,'') 'Prod.Analisis8' " & _
                      ",coalesce(dd.Analisis9,'') 'Prod.Analisis9' " & _
                      ",coalesce(dd.Analisis10,'') 'Prod.Analisis10' "
        ' These are again constants and need no grouping, even where a name matches a real table
        ' column.
        PsqlSelect = PsqlSelect & ",0 precio,0 descuentoGlobal,'' 'Prod.UnidadAlt' ,'' 'Prod.FactorAlt','' 'Prod.Unidad' "
        PsqlSelect = PsqlSelect & ",'' folioclase,'' fecha,0 nromensaje,'' vigencia,'' razonsocial,'' codlegal,'' numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro "

        ' The product analysis fields 11 to 20 follow the same coalesce pattern, and each raw dd
        ' column is grouped on the second group-by line.
        PsqlSelect = PsqlSelect & ", coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20'"
        PsqlSelect = PsqlSelect & ", coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' "
        ' These three columns are aggregates, so they are left out of the GROUP BY. Each MAX is
        ' taken on its own: a group whose lines have origins (FV,10) and (GD,5) yields GD and 10.
        PsqlSelect = PsqlSelect & ", max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,0)) correlativoorigen, max(coalesce(dd.secuenciaorigen,0)) secuenciaorigen "
        ' The subquery repeats the same MAX expressions to look up the origin document's numero.
        ' $EMPRESA$ stays as literal text here and is not replaced by this function. If no
        ' document matches, the result is NULL. If more than one row matches, SQL Server rejects
        ' the scalar subquery at run time.
        PsqlSelect = PsqlSelect & ", (select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,0)) ) as numeroorigen"
        ' The twenty auxiliary line values are coalesced to '' like the analysis fields and are
        ' grouped raw on the last group-by line.
        PsqlSelect = PsqlSelect & ", coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20' "

        ' SQL Server rejects a grouped query whose select list names a column that is neither
        ' aggregated nor grouped. So every real column added to PsqlSelect outside MAX must also
        ' be added here. Grouping on the raw column is enough for the coalesce expression built on
        ' it.
        PsqlGroupBy = ",d.emitido, t.largonumero, t.largoserie, t.seriedocto "
        PsqlGroupBy = PsqlGroupBy & ", dd.analisis1, dd.analisis2, dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7, dd.analisis8, dd.analisis9, dd.analisis10, dd.analisis11, dd.analisis12, dd.analisis13, dd.analisis14, dd.analisis15, dd.analisis16, dd.analisis17, dd.analisis18, dd.analisis19, dd.analisis20"
        ' The document fields E1 to E30 and the product fields 21 to 30 match the coalesce columns
        ' in the second and third long select lines.
        PsqlGroupBy = PsqlGroupBy & ", d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, d.AnalisisE4, d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30"

        PsqlGroupBy = PsqlGroupBy & ", dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10, dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "

        ' The fragment begins with "and", so the caller must already have a WHERE clause with at
        ' least one condition. It keeps only rows whose document type, through alias t, has
        ' emision equal to 'S'.
        PsqlWhere = "and  t.emision = 'S'"
        ' Grouping by Cliente or Proveedor names p.ctacte, as the other listings join it.
        PsqlFrom = " left join ctacte p on  D.Empresa = P.Empresa And D.TipoCtaCte = P.TipoCtaCte And D.IdCtaCte = P.CtaCte"

    End Function
End Class
