' Copies the current values of document product lines, payment lines and formula rows into their
' matching Save_ properties, keeping a snapshot of each object as it was read. It also fills the
' tax entries of a collection, row by row, from the first table of a dataset. Each method works
' only on the object it is given, and none of them calls another here. Option Compare Text makes
' string comparisons in this file case-insensitive.
Option Compare Text
Imports brimeMex.brimeMex
Imports elvavelTipoCP_Rules
Imports elvavelComun
Imports elvavelComun.elvavelGlobales
Imports elvavelGeneralNet
Imports ElvavelConta.elvavelConta
Imports ElvavelGeneral

Partial Public Class elvavelPOSDA_Documentos
#Region "Variables Genericas"

#End Region
    ''' <summary>
    ''' Fills the tax objects already in colp by 1-based position from the rows of the first table
    ''' of ds: row 1 goes to item 1, row 2 to item 2, and so on. colp must hold at least as many
    ''' items as the table has rows, because Collection.Item with an index past Count raises an
    ''' error. An empty table leaves colp unchanged.
    ''' </summary>
    Sub CargarColeccionCadaImpuestosLP(ByVal ds As DataSet, ByRef colp As Collection)
        Dim ldr As DataRow
        Dim ldt As DataTable
        Dim ind As Integer
        Dim cantidadimpuestosLp As Integer
        Dim impo As brimeMex.brimeMex.IImpuestos
        Dim CuentaCampos(20) As Integer
        cantidadimpuestosLp = 2
        ldt = ds.Tables(0)
        ' Collection indexes start at 1, so the counter starts at 1 rather than 0.
        ind = 1
        If ldt.Rows.Count > 0 Then
            For Each ldr In ldt.Rows
                impo = colp.Item(ind)
                colp.Item(ind).idlp = FuncGeneral.Sql2Vb(ldr("IdLisPrecio"), 20)
                ' The percentage is stored as a positive fraction, so an IPorc of 19 or -19 both
                ' give a tasa of 0.19.
                colp.Item(ind).tasa = Math.Abs(FuncGeneral.Sql2Vb(ldr("IPorc"), 5) / 100)
                colp.Item(ind).fijoLp = FuncGeneral.Sql2Vb(ldr("Ifijo"), 5)
                colp.Item(ind).MonedaLP = FuncGeneral.Sql2Vb(ldr("Moneda"), 8)
                ind = ind + 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies each live field of a product line into its Save_ counterpart. This covers discount
    ''' percentages, amounts, serial and lot, origin document, dates, location and the thirty
    ''' analysis fields.
    ''' </summary>
    Private Sub PosReadProductos(ByVal productoC As brimeMex.brimeMex.IDocumentoD)
        productoC.Save_Linea = productoC.Linea
        productoC.Save_Secuencia = productoC.Secuencia
        productoC.Save_Producto = productoC.producto
        productoC.Save_UnidadIngreso = productoC.UnidadIngreso
        productoC.Save_Cantidad = productoC.Cantidad
        productoC.Save_CantidadIngreso = productoC.CantidadIngreso
        productoC.Save_PrecioIngreso = productoC.PrecioIngreso
        productoC.Save_PorcentajeDR = productoC.PorcentajeDR
        productoC.Save_PorcentajeDR1 = productoC.PorcentajeDR1
        productoC.Save_PorcentajeDR2 = productoC.PorcentajeDR2
        productoC.Save_PorcentajeDR3 = productoC.PorcentajeDR3
        productoC.Save_PorcentajeDR4 = productoC.PorcentajeDR4
        productoC.Save_PorcentajeDR5 = productoC.PorcentajeDR5
        productoC.Save_SubTotalIngreso = productoC.SubTotalIngreso
        productoC.Save_ImpuestoIngreso = productoC.ImpuestoIngreso
        productoC.Save_NetoIngreso = productoC.NetoIngreso
        productoC.Save_TotalIngreso = productoC.TotalIngreso
        productoC.Save_Serie = productoC.Serie
        productoC.Save_Lote = productoC.Lote
        productoC.Save_vigente = productoC.Vigente
        productoC.Save_Impuesto = productoC.Impuesto
        productoC.Save_TipoDoctoOrigen = productoC.TipodoctoOrigen
        productoC.Save_CorrelativoOrigen = productoC.CorrelativoOrigen
        productoC.Save_SecuenciaOrigen = productoC.SecuenciaOrigen
        productoC.Save_Bodega = productoC.Bodega
        productoC.Save_Comentario = productoC.Comentario
        productoC.Save_fechaentrega = productoC.FechaEntrega
        productoC.Save_FechaVcto = productoC.FechaVcto
        productoC.Save_Bodega = productoC.Bodega
        productoC.Save_Ubicacion = productoC.Ubicacion
        productoC.save_Analisis1 = productoC.Analisis1
        productoC.save_Analisis2 = productoC.Analisis2
        productoC.save_Analisis3 = productoC.Analisis3
        productoC.save_Analisis4 = productoC.Analisis4
        productoC.save_Analisis5 = productoC.Analisis5
        productoC.save_Analisis6 = productoC.Analisis6
        productoC.save_Analisis7 = productoC.Analisis7
        productoC.save_Analisis8 = productoC.Analisis8
        productoC.save_Analisis9 = productoC.Analisis9
        productoC.save_Analisis10 = productoC.Analisis10
        productoC.save_Analisis11 = productoC.Analisis11
        productoC.save_Analisis12 = productoC.Analisis12
        productoC.save_Analisis13 = productoC.Analisis13
        productoC.save_Analisis14 = productoC.Analisis14
        productoC.save_Analisis15 = productoC.Analisis15
        productoC.save_Analisis16 = productoC.Analisis16
        productoC.save_Analisis17 = productoC.Analisis17
        productoC.save_Analisis18 = productoC.Analisis18
        productoC.save_Analisis19 = productoC.Analisis19
        productoC.save_Analisis20 = productoC.Analisis20
        productoC.save_Analisis21 = productoC.Analisis21
        productoC.save_Analisis22 = productoC.Analisis22
        productoC.save_Analisis23 = productoC.Analisis23
        productoC.save_Analisis24 = productoC.Analisis24
        productoC.save_Analisis25 = productoC.Analisis25
        productoC.save_Analisis26 = productoC.Analisis26
        productoC.save_Analisis27 = productoC.Analisis27
        productoC.save_Analisis28 = productoC.Analisis28
        productoC.save_Analisis29 = productoC.Analisis29
        productoC.save_Analisis30 = productoC.Analisis30
        ' The auxiliary value arrays are copied only when IsAuxContab is true for the current
        ' document type. Otherwise the save arrays keep whatever they held before.
        If Curtipodocto.IsAuxContab() Then
            Dim ik As Integer
            ' ReDim without Preserve creates a fresh array with indexes 0 to 20. The loop fills
            ' only 1 to 20 and leaves index 0 at its default. The snapshot is a separate array
            ' from Aux_Valor, which must have indexes up to 20.
            ReDim productoC.save_Aux_Valor(20)
            For ik = 1 To 20
                productoC.save_Aux_Valor(ik) = productoC.Aux_Valor(ik)
            Next
            ReDim productoC.save_Valor(20)
            For ik = 1 To 20
                productoC.save_Valor(ik) = productoC.Valor(ik)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Records the current payment-line values in the Save_ properties, in the same way as the
    ''' product-line snapshot.
    ''' </summary>
    Public Sub PosReadPagos(ByVal PagoC As brimeMex.brimeMex.IDocumentoP)
        PagoC.Save_Linea = PagoC.Linea
        PagoC.Save_LineaTipo = PagoC.LineaTipo
        PagoC.Save_CodigoPago = PagoC.CodigoPago
        PagoC.Save_TipoPago = PagoC.Tipopago
        PagoC.Save_FechaVcto = PagoC.FechaVcto
        PagoC.Save_Monto = PagoC.Monto
        PagoC.Save_MontoIngreso = PagoC.MontoIngreso
        PagoC.Save_TipoDoctoPago = PagoC.TipoDoctoPago
        ' Save_NroDoctoPago is filled from NroDoctoPagoING, not from a property with its own name.
        PagoC.Save_NroDoctoPago = PagoC.NroDoctoPagoING
        PagoC.Save_Cuenta = PagoC.Cuenta
        PagoC.save_entidad = PagoC.Entidad
        PagoC.save_NumAutoriza = PagoC.NumAutoriza
        PagoC.save_CuentaPago = PagoC.CuentaPago
        PagoC.Save_FechaVctoTarjeta = PagoC.FechaVctoTarjeta
        PagoC.Save_PropietarioTarjeta = PagoC.PropietarioTarjeta
        PagoC.Save_FechaVctoDocto = PagoC.FechaVcto
        PagoC.Save_RutComprador = PagoC.RutComprador
        PagoC.Save_RutGirador = PagoC.RutGirador
        PagoC.Save_MontoPago = PagoC.MontoPago
        PagoC.Save_MonedaPago = PagoC.MonedaPago
        PagoC.Save_ParidadPago = PagoC.Paridadpago
        PagoC.save_ValorGenerico = PagoC.ValorGenerico
    End Sub
    ''' <summary>
    ''' Records the formula's amounts, adjustment, text and percentage before the percentage may be
    ''' overwritten below.
    ''' </summary>
    Public Sub PosReadFormulas(ByVal Formul As brimeMex.brimeMex.ITipoDocumentoFormula)
        Formul.Save_Monto = Formul.Monto
        Formul.Save_MontoIngreso = Formul.MontoIngreso
        Formul.Save_Ajuste = Formul.Ajuste
        Formul.Save_AjusteIngreso = Formul.AjusteIngreso
        Formul.Save_Texto = Formul.Texto
        Formul.Save_Porcentaje = Formul.Porcentaje
        Formul.Save_MontoBimoneda = Formul.MontoBimoneda

        ' Porcentaje is replaced by PorcentajeFormula only when that value is non-zero. Because
        ' the save happens first, Porcentaje 10 with PorcentajeFormula 15 leaves Save_Porcentaje
        ' at 10 and Porcentaje at 15. A PorcentajeFormula of 0 leaves Porcentaje untouched.
        ' Swapping the order would record 15 as the saved value.
        If Formul.PorcentajeFormula <> 0 Then
            Formul.Porcentaje = Formul.PorcentajeFormula
        End If
    End Sub

End Class
