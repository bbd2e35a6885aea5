' Copies the rows of a query result, one by one, onto product-detail entries that already exist in
' the document's DBDetailsKitPrec collection, starting at a position the caller gives. Each column
' is converted through FuncGeneral.Sql2Vb into the VB type named by its TiposVB code. All rows are
' then tagged with one shared kit sequence. The method works through the class-level Producto
' reference, so after the call it points at the last entry filled. Option Compare Text makes
' string comparisons in this file case-insensitive.
Option Compare Text

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports ElvavelGeneral
Imports brimeMex.brimeMex
Imports elvavelCommonDataAccess.elvavelCn
Imports System.Net.Mail

Partial Public Class elvavelPOSDA_Documentos


#Region "Documentos Detalle"
#Region "Detalle productos"

#Region "PreciosK"


    ''' <summary>
    ''' Fills entries indice, indice+1, ... of Documento.DBDetailsKitPrec from the rows of
    ''' ds.Tables(0), in row order. For example, with indice = 3 and two rows, entries 3 and 4 are
    ''' overwritten and both get SecuenciaKit = KSecuenciaKit. The caller's own index stays 3
    ''' because indice is passed ByVal. No entry is added, so the collection must already hold an
    ''' entry at every position from indice for as many rows as the table has.
    ''' </summary>
    Public Sub CargarColeccionPreviosKV(ByVal indice As Integer, ByVal ds As DataSet, ByVal ConservaValores As Boolean, ByVal KSecuenciaKit As Long)

        Dim campo(20) As Integer
        Dim i As Integer, ctd As Integer, k As Integer
        i = 1
        ctd = 2
        ' Only the first table of the DataSet is read, and any other tables are ignored. A Nothing
        ' DataSet, or one with no tables, raises an exception here before any entry is touched.
        Dim Dt As DataTable = ds.Tables(0)

        Dim row As DataRow
        Dim ctd1 As Integer = 1

        ' On an empty table nothing is changed, and Producto keeps whatever entry it referenced
        ' before the call.
        If Dt.Rows.Count > 0 Then
            ' Each loop pass fills one entry from one row. Every column named below must exist in
            ' the table, because DataRow raises an exception for an unknown column name. If that
            ' happens part-way through, the entries already filled stay filled and the remaining
            ' entries keep their old values.
            For Each row In Dt.Rows
                ' Producto is shared with the rest of the partial class and is reassigned on every
                ' pass. Code that reads Producto after this call sees the entry built from the
                ' last row.
                Producto = Documento.DBDetailsKitPrec.Item(indice)
                ' Both flags are set the same way on every entry. ConservaValores is copied
                ' unchanged from the argument.
                Producto.swValidaProd = True
                Producto.ConservaValores = ConservaValores
                ' Secuencia and Linea are converted with the decimal code. VB identifiers are
                ' case-insensitive, so ValorVBdecimal and ValorVBDecimal are the same member.
                Producto.Secuencia = FuncGeneral.Sql2Vb(row("Secuencia"), TiposVB.ValorVBdecimal)
                Producto.Linea = FuncGeneral.Sql2Vb(row("Linea"), TiposVB.ValorVBdecimal)
                Producto.producto = FuncGeneral.Sql2Vb(row("Producto"), TiposVB.ValorVBString)
                Producto.Cantidad = FuncGeneral.Sql2Vb(row("Cantidad"), TiposVB.ValorVBDouble)
                Producto.precio = FuncGeneral.Sql2Vb(row("Precio"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR = FuncGeneral.Sql2Vb(row("PorcentajeDR"), TiposVB.ValorVBDouble)
                ' PorcentajeDR1 is read from the same PorcentajeDR column as PorcentajeDR, so the
                ' two properties start with equal values.
                Producto.PorcentajeDR1 = FuncGeneral.Sql2Vb(row("PorcentajeDR"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR2 = FuncGeneral.Sql2Vb(row("PorcentajeDR2"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR3 = FuncGeneral.Sql2Vb(row("PorcentajeDR3"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR4 = FuncGeneral.Sql2Vb(row("PorcentajeDR4"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR5 = FuncGeneral.Sql2Vb(row("PorcentajeDR5"), TiposVB.ValorVBDouble)
                Producto.Subtotal = FuncGeneral.Sql2Vb(row("Subtotal"), TiposVB.ValorVBDouble)
                Producto.Impuesto = FuncGeneral.Sql2Vb(row("Impuesto"), TiposVB.ValorVBDouble)
                Producto.Neto = FuncGeneral.Sql2Vb(row("Neto"), TiposVB.ValorVBDouble)
                Producto.DRGlobal = FuncGeneral.Sql2Vb(row("DRGlobal"), TiposVB.ValorVBDouble)
                Producto.total = FuncGeneral.Sql2Vb(row("Total"), TiposVB.ValorVBDouble)
                Producto.PrecioAjustado = FuncGeneral.Sql2Vb(row("PrecioAjustado"), TiposVB.ValorVBDouble)

                Producto.Costo = FuncGeneral.Sql2Vb(row("Costo"), TiposVB.ValorVBDouble)
                Producto.UnidadIngreso = FuncGeneral.Sql2Vb(row("UnidadIngreso"), TiposVB.ValorVBDouble)

                ' The Ingreso columns form a second set of quantity, price and amount fields
                ' parallel to Cantidad, Precio, Subtotal, Impuesto, Neto, DRGlobal and Total. Each
                ' set is copied from its own column and none is derived from another.
                Producto.CantidadIngreso = FuncGeneral.Sql2Vb(row("CantidadIngreso"), TiposVB.ValorVBDouble)
                Producto.PrecioIngreso = FuncGeneral.Sql2Vb(row("PrecioIngreso"), TiposVB.ValorVBDouble)
                Producto.SubTotalIngreso = FuncGeneral.Sql2Vb(row("SubTotalIngreso"), TiposVB.ValorVBDouble)
                Producto.ImpuestoIngreso = FuncGeneral.Sql2Vb(row("ImpuestoIngreso"), TiposVB.ValorVBDouble)
                Producto.NetoIngreso = FuncGeneral.Sql2Vb(row("NetoIngreso"), TiposVB.ValorVBDouble)
                Producto.DRGlobalIngreso = FuncGeneral.Sql2Vb(row("DRGlobalIngreso"), TiposVB.ValorVBDouble)
                Producto.TotalIngreso = FuncGeneral.Sql2Vb(row("TotalIngreso"), TiposVB.ValorVBDouble)


                Producto.Serie = FuncGeneral.Sql2Vb(row("Serie"), TiposVB.ValorVBString)
                Producto.Lote = FuncGeneral.Sql2Vb(row("Lote"), TiposVB.ValorVBString)
                Producto.FechaVcto = FuncGeneral.Sql2Vb(row("FechaVcto"), TiposVB.ValorVBDate)


                'Dejar referenciado el documento de origen
                '04-06-2008
                Producto.TipodoctoOrigen = FuncGeneral.Sql2Vb(row("TipoDocto"), TiposVB.ValorVBString)
                ' Together with the TipoDocto column above and the Secuencia copy below, this
                ' keeps the type, number and line of the source document on the new entry.
                Producto.CorrelativoOrigen = FuncGeneral.Sql2Vb(row("Correlativo"), TiposVB.ValorVBDouble)

                ' The row's Secuencia value is stored twice: once as the entry's own Secuencia and
                ' once as SecuenciaOrigen, which points back to the source line.
                Producto.SecuenciaOrigen = FuncGeneral.Sql2Vb(row("Secuencia"), TiposVB.ValorVBDecimal)


                Producto.Bodega = FuncGeneral.Sql2Vb(row("Bodega"), TiposVB.ValorVBString)
                Producto.CentroCosto = FuncGeneral.Sql2Vb(row("CentroCosto"), TiposVB.ValorVBString)
                ' Both inventory factors are converted to Long, unlike the amount columns, which
                ' become Double.
                Producto.FactorInventario = FuncGeneral.Sql2Vb(row("FactorInventario"), TiposVB.ValorVBLong)

                Producto.FactorInvProyectado = FuncGeneral.Sql2Vb(row("FactorInvProyectado"), TiposVB.ValorVBLong)

                '01/02/2008
                Producto.FechaEntrega = FuncGeneral.Sql2Vb(row("FechaEntrega"), TiposVB.ValorVBDate)

                Producto.CantidadAsignada = FuncGeneral.Sql2Vb(row("CantidadAsignada"), TiposVB.ValorVBDouble)
                Producto.Fecha = FuncGeneral.Sql2Vb(row("Fecha"), TiposVB.ValorVBDate)
                ' SE REEMPLAZA OBS POR COMENTARIO
                Producto.Comentario = FuncGeneral.Sql2Vb(row("Comentario"), TiposVB.ValorVBString)
                Producto.Vigente = FuncGeneral.Sql2Vb(row("Vigente"), TiposVB.ValorVBString)
                Producto.Ubicacion = FuncGeneral.Sql2Vb(row("Ubicacion"), TiposVB.ValorVBString)
                Producto.Cuenta = FuncGeneral.Sql2Vb(row("Cuenta"), TiposVB.ValorVBString)
                Producto.SeriePrint = FuncGeneral.Sql2Vb(row("SeriePrint"), TiposVB.ValorVBString)

                'Bimoneda
                Producto.PrecioBimoneda = FuncGeneral.Sql2Vb(row("PrecioBimoneda"), TiposVB.ValorVBDouble)
                ' The Bimoneda columns are a third parallel amount set, loaded the same way as the
                ' base and Ingreso sets.
                Producto.SubTotalBimoneda = FuncGeneral.Sql2Vb(row("SubTotalBimoneda"), TiposVB.ValorVBDouble)
                Producto.ImpuestoBimoneda = FuncGeneral.Sql2Vb(row("ImpuestoBimoneda"), TiposVB.ValorVBDouble)
                Producto.NetoBimoneda = FuncGeneral.Sql2Vb(row("NetoBimoneda"), TiposVB.ValorVBDouble)
                Producto.DRGlobalBimoneda = FuncGeneral.Sql2Vb(row("DRGlobalBimoneda"), TiposVB.ValorVBDouble)
                Producto.TotalBimoneda = FuncGeneral.Sql2Vb(row("TotalBimoneda"), TiposVB.ValorVBDouble)
                'Fin bimoneda

                Producto.Analisis1 = FuncGeneral.Sql2Vb(row("Analisis1"), TiposVB.ValorVBString)
                ' Analysis codes 1 to 30 are copied as strings one by one. A new analysis column
                ' needs its own line here and a matching column in the query.
                Producto.Analisis2 = FuncGeneral.Sql2Vb(row("Analisis2"), TiposVB.ValorVBString)
                Producto.Analisis3 = FuncGeneral.Sql2Vb(row("Analisis3"), TiposVB.ValorVBString)
                Producto.Analisis4 = FuncGeneral.Sql2Vb(row("Analisis4"), TiposVB.ValorVBString)
                Producto.Analisis5 = FuncGeneral.Sql2Vb(row("Analisis5"), TiposVB.ValorVBString)
                Producto.Analisis6 = FuncGeneral.Sql2Vb(row("Analisis6"), TiposVB.ValorVBString)
                Producto.Analisis7 = FuncGeneral.Sql2Vb(row("Analisis7"), TiposVB.ValorVBString)
                Producto.Analisis8 = FuncGeneral.Sql2Vb(row("Analisis8"), TiposVB.ValorVBString)
                Producto.Analisis9 = FuncGeneral.Sql2Vb(row("Analisis9"), TiposVB.ValorVBString)
                Producto.Analisis10 = FuncGeneral.Sql2Vb(row("Analisis10"), TiposVB.ValorVBString)
                Producto.Analisis11 = FuncGeneral.Sql2Vb(row("Analisis11"), TiposVB.ValorVBString)
                Producto.Analisis12 = FuncGeneral.Sql2Vb(row("Analisis12"), TiposVB.ValorVBString)
                Producto.Analisis13 = FuncGeneral.Sql2Vb(row("Analisis13"), TiposVB.ValorVBString)
                Producto.Analisis14 = FuncGeneral.Sql2Vb(row("Analisis14"), TiposVB.ValorVBString)
                Producto.Analisis15 = FuncGeneral.Sql2Vb(row("Analisis15"), TiposVB.ValorVBString)
                Producto.Analisis16 = FuncGeneral.Sql2Vb(row("Analisis16"), TiposVB.ValorVBString)
                Producto.Analisis17 = FuncGeneral.Sql2Vb(row("Analisis17"), TiposVB.ValorVBString)
                Producto.Analisis18 = FuncGeneral.Sql2Vb(row("Analisis18"), TiposVB.ValorVBString)
                Producto.Analisis19 = FuncGeneral.Sql2Vb(row("Analisis19"), TiposVB.ValorVBString)
                Producto.Analisis20 = FuncGeneral.Sql2Vb(row("Analisis20"), TiposVB.ValorVBString)
                Producto.Analisis21 = FuncGeneral.Sql2Vb(row("Analisis21"), TiposVB.ValorVBString)
                Producto.Analisis22 = FuncGeneral.Sql2Vb(row("Analisis22"), TiposVB.ValorVBString)
                Producto.Analisis23 = FuncGeneral.Sql2Vb(row("Analisis23"), TiposVB.ValorVBString)
                Producto.Analisis24 = FuncGeneral.Sql2Vb(row("Analisis24"), TiposVB.ValorVBString)
                Producto.Analisis25 = FuncGeneral.Sql2Vb(row("Analisis25"), TiposVB.ValorVBString)
                Producto.Analisis26 = FuncGeneral.Sql2Vb(row("Analisis26"), TiposVB.ValorVBString)
                Producto.Analisis27 = FuncGeneral.Sql2Vb(row("Analisis27"), TiposVB.ValorVBString)
                Producto.Analisis28 = FuncGeneral.Sql2Vb(row("Analisis28"), TiposVB.ValorVBString)
                Producto.Analisis29 = FuncGeneral.Sql2Vb(row("Analisis29"), TiposVB.ValorVBString)
                Producto.Analisis30 = FuncGeneral.Sql2Vb(row("Analisis30"), TiposVB.ValorVBString)

                ' UniMedDynamic is loaded as a Double, not as a string.
                Producto.UniMedDynamic = FuncGeneral.Sql2Vb(row("UniMedDynamic"), TiposVB.ValorVBDouble)
                Producto.ProdAlias = FuncGeneral.Sql2Vb(row("ProdAlias"), TiposVB.ValorVBString)

                'Dsctos por Bandas
                Producto.DRGlobal1 = FuncGeneral.Sql2Vb(row("DRGlobal1"), TiposVB.ValorVBDouble)
                ' The global discount bands 1 to 5 are copied for the base set here, then for the
                ' Ingreso set and the Bimoneda set in the next two blocks. That gives fifteen band
                ' values per entry.
                Producto.DRGlobal2 = FuncGeneral.Sql2Vb(row("DRGlobal2"), TiposVB.ValorVBDouble)
                Producto.DRGlobal3 = FuncGeneral.Sql2Vb(row("DRGlobal3"), TiposVB.ValorVBDouble)
                Producto.DRGlobal4 = FuncGeneral.Sql2Vb(row("DRGlobal4"), TiposVB.ValorVBDouble)
                Producto.DRGlobal5 = FuncGeneral.Sql2Vb(row("DRGlobal5"), TiposVB.ValorVBDouble)

                ' These are the band discounts for the Ingreso amount set.
                Producto.DRGlobal1Ingreso = FuncGeneral.Sql2Vb(row("DRGlobal1Ingreso"), TiposVB.ValorVBDouble)
                Producto.DRGlobal2Ingreso = FuncGeneral.Sql2Vb(row("DRGlobal2Ingreso"), TiposVB.ValorVBDouble)
                Producto.DRGlobal3Ingreso = FuncGeneral.Sql2Vb(row("DRGlobal3Ingreso"), TiposVB.ValorVBDouble)
                Producto.DRGlobal4Ingreso = FuncGeneral.Sql2Vb(row("DRGlobal4Ingreso"), TiposVB.ValorVBDouble)
                Producto.DRGlobal5Ingreso = FuncGeneral.Sql2Vb(row("DRGlobal5Ingreso"), TiposVB.ValorVBDouble)

                ' These are the band discounts for the Bimoneda amount set.
                Producto.DRGlobal1Bimoneda = FuncGeneral.Sql2Vb(row("DRGlobal1Bimoneda"), TiposVB.ValorVBDouble)
                Producto.DRGlobal2Bimoneda = FuncGeneral.Sql2Vb(row("DRGlobal2Bimoneda"), TiposVB.ValorVBDouble)
                Producto.DRGlobal3Bimoneda = FuncGeneral.Sql2Vb(row("DRGlobal3Bimoneda"), TiposVB.ValorVBDouble)
                Producto.DRGlobal4Bimoneda = FuncGeneral.Sql2Vb(row("DRGlobal4Bimoneda"), TiposVB.ValorVBDouble)
                Producto.DRGlobal5Bimoneda = FuncGeneral.Sql2Vb(row("DRGlobal5Bimoneda"), TiposVB.ValorVBDouble)

                Producto.PorcentajeDR2 = FuncGeneral.Sql2Vb(row("PorcentajeDR2"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR3 = FuncGeneral.Sql2Vb(row("PorcentajeDR3"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR4 = FuncGeneral.Sql2Vb(row("PorcentajeDR4"), TiposVB.ValorVBDouble)
                Producto.PorcentajeDR5 = FuncGeneral.Sql2Vb(row("PorcentajeDR5"), TiposVB.ValorVBDouble)

                ' The ValPorcentajeDR1 to 5 values are loaded as stored columns in each of the
                ' three sets. They are not computed from the PorcentajeDR fields.
                Producto.ValPorcentajeDR1 = FuncGeneral.Sql2Vb(row("ValPorcentajeDR1"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR2 = FuncGeneral.Sql2Vb(row("ValPorcentajeDR2"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR3 = FuncGeneral.Sql2Vb(row("ValPorcentajeDR3"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR4 = FuncGeneral.Sql2Vb(row("ValPorcentajeDR4"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR5 = FuncGeneral.Sql2Vb(row("ValPorcentajeDR5"), TiposVB.ValorVBDouble)

                Producto.ValPorcentajeDR1Ingreso = FuncGeneral.Sql2Vb(row("ValPorcentajeDR1Ingreso"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR2Ingreso = FuncGeneral.Sql2Vb(row("ValPorcentajeDR2Ingreso"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR3Ingreso = FuncGeneral.Sql2Vb(row("ValPorcentajeDR3Ingreso"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR4Ingreso = FuncGeneral.Sql2Vb(row("ValPorcentajeDR4Ingreso"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR5Ingreso = FuncGeneral.Sql2Vb(row("ValPorcentajeDR5Ingreso"), TiposVB.ValorVBDouble)

                Producto.ValPorcentajeDR1Bimoneda = FuncGeneral.Sql2Vb(row("ValPorcentajeDR1Bimoneda"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR2Bimoneda = FuncGeneral.Sql2Vb(row("ValPorcentajeDR2Bimoneda"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR3Bimoneda = FuncGeneral.Sql2Vb(row("ValPorcentajeDR3Bimoneda"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR4Bimoneda = FuncGeneral.Sql2Vb(row("ValPorcentajeDR4Bimoneda"), TiposVB.ValorVBDouble)
                Producto.ValPorcentajeDR5Bimoneda = FuncGeneral.Sql2Vb(row("ValPorcentajeDR5Bimoneda"), TiposVB.ValorVBDouble)

                ' MontoAsignado is loaded as a Double. Receta, which follows, is kept as a string.
                Producto.MontoAsignado = FuncGeneral.Sql2Vb(row("MontoAsignado"), TiposVB.ValorVBDouble)
                'Pricing
                Producto.Receta = FuncGeneral.Sql2Vb(row("Receta"), TiposVB.ValorVBString)
                ' Every entry filled in this call gets the same SecuenciaKit from the argument,
                ' not from the row. This is what groups the whole result set under one kit.
                Producto.SecuenciaKit = KSecuenciaKit

                ' Moving to the next position keeps entries matched to rows in order: row n of the
                ' table always lands on entry indice + n, counting n from zero.
                indice = indice + 1
            Next row
        End If
    End Sub

#End Region

#End Region


#End Region
End Class
