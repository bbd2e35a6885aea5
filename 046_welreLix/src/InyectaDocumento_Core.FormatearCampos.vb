#Region "Imports"

Imports DraviFen.AccesoDatos.FuncionesSQL


#End Region

Partial Public Class InyectaDocumento_Core


#Region "Formatear Campos"

    ''' <summary>
    ''' Converts the listed columns of the header, line-item, payment and payment-value tables in
    ''' place, one cell at a time. Each line reads and writes only its own cell, so the order of
    ''' tables, rows and columns does not matter. No original database value is kept once its cell
    ''' is overwritten.
    ''' </summary>
    Private Function FormatearCampos() As String
        ' Runs four loops one after another over the class's header, line-item, payment and
        ' payment-value DataTables, and reuses the single counter index in each. Every listed cell
        ' is read, passed to Sql2Vb with a fixed code for that column, and the result is stored
        ' back in the same cell. The method keeps no state of its own beyond that counter. The
        ' tables must already hold their rows, with every named column, before it is called. A
        ' second call sends already converted values through Sql2Vb again, because nothing marks a
        ' cell as done.
        Dim index As Long

        ' Writing a cell of an Unchanged row sets its RowState to Modified, so after this pass
        ' GetChanges or a data adapter will see every row here as changed. An empty table gives 0
        ' To -1, and the loop body never runs.
        For index = 0 To dtEncabezado.Rows.Count - 1
            ' Columns are looked up by name. DataColumnCollection ignores case when no two names
            ' differ only by case, so the mixed casing of these names still resolves. A name
            ' missing from the table makes DataRow.Item throw ArgumentException. That stops the
            ' method partway, and cells handled before it stay converted.
            dtEncabezado.Rows(index).Item("Fecha") = Sql2Vb(dtEncabezado.Rows(index).Item("Fecha"), 7)
            ' The right side of each line is evaluated before the assignment, so Sql2Vb always
            ' receives the value the cell held before this line. The result must be storable in
            ' the column's DataType, or the DataRow setter throws ArgumentException. A ReadOnly
            ' column also refuses the write.
            dtEncabezado.Rows(index).Item("FechaVcto") = Sql2Vb(dtEncabezado.Rows(index).Item("FechaVcto"), 7)
            dtEncabezado.Rows(index).Item("FechauModif") = Sql2Vb(dtEncabezado.Rows(index).Item("FechauModif"), 7)
            dtEncabezado.Rows(index).Item("fechacierre") = Sql2Vb(dtEncabezado.Rows(index).Item("fechacierre"), 7)
            ' From paridad down to the end of this loop every header column uses 5. A header row
            ' therefore costs 27 Sql2Vb calls, with 4 dates at 7 and 23 other columns at 5.
            dtEncabezado.Rows(index).Item("paridad") = Sql2Vb(dtEncabezado.Rows(index).Item("paridad"), 5)
            dtEncabezado.Rows(index).Item("neto") = Sql2Vb(dtEncabezado.Rows(index).Item("neto"), 5)
            dtEncabezado.Rows(index).Item("subtotal") = Sql2Vb(dtEncabezado.Rows(index).Item("subtotal"), 5)
            dtEncabezado.Rows(index).Item("total") = Sql2Vb(dtEncabezado.Rows(index).Item("total"), 5)
            ' Each ingreso column is read from its own cell. Nothing here recomputes it from neto,
            ' subtotal or total, so if a pair disagrees before the pass it still disagrees after.
            dtEncabezado.Rows(index).Item("netoingreso") = Sql2Vb(dtEncabezado.Rows(index).Item("netoingreso"), 5)
            dtEncabezado.Rows(index).Item("subtotalingreso") = Sql2Vb(dtEncabezado.Rows(index).Item("subtotalingreso"), 5)
            dtEncabezado.Rows(index).Item("totalingreso") = Sql2Vb(dtEncabezado.Rows(index).Item("totalingreso"), 5)
            dtEncabezado.Rows(index).Item("comisioncantidad") = Sql2Vb(dtEncabezado.Rows(index).Item("comisioncantidad"), 5)
            dtEncabezado.Rows(index).Item("comisionlprecio") = Sql2Vb(dtEncabezado.Rows(index).Item("comisionlprecio"), 5)
            dtEncabezado.Rows(index).Item("comisionmonto") = Sql2Vb(dtEncabezado.Rows(index).Item("comisionmonto"), 5)
            dtEncabezado.Rows(index).Item("pago") = Sql2Vb(dtEncabezado.Rows(index).Item("pago"), 5)
            dtEncabezado.Rows(index).Item("donacion") = Sql2Vb(dtEncabezado.Rows(index).Item("donacion"), 5)
            dtEncabezado.Rows(index).Item("drcondpago") = Sql2Vb(dtEncabezado.Rows(index).Item("drcondpago"), 5)
            ' The numbered columns are listed one by one rather than built from a name pattern. A
            ' new porcdr5 column would be left unconverted unless it gets its own line.
            dtEncabezado.Rows(index).Item("porcdr1") = Sql2Vb(dtEncabezado.Rows(index).Item("porcdr1"), 5)
            dtEncabezado.Rows(index).Item("porcdr2") = Sql2Vb(dtEncabezado.Rows(index).Item("porcdr2"), 5)
            dtEncabezado.Rows(index).Item("porcdr3") = Sql2Vb(dtEncabezado.Rows(index).Item("porcdr3"), 5)
            dtEncabezado.Rows(index).Item("porcdr4") = Sql2Vb(dtEncabezado.Rows(index).Item("porcdr4"), 5)
            ' The bimoneda group is converted the same way as the plain and ingreso groups. Each
            ' cell is handled on its own, without reference to paridadbimoneda or any other
            ' column.
            dtEncabezado.Rows(index).Item("netobimoneda") = Sql2Vb(dtEncabezado.Rows(index).Item("netobimoneda"), 5)
            dtEncabezado.Rows(index).Item("subtotalbimoneda") = Sql2Vb(dtEncabezado.Rows(index).Item("subtotalbimoneda"), 5)
            dtEncabezado.Rows(index).Item("totalbimoneda") = Sql2Vb(dtEncabezado.Rows(index).Item("totalbimoneda"), 5)
            dtEncabezado.Rows(index).Item("paridadbimoneda") = Sql2Vb(dtEncabezado.Rows(index).Item("paridadbimoneda"), 5)
            dtEncabezado.Rows(index).Item("paridadadic") = Sql2Vb(dtEncabezado.Rows(index).Item("paridadadic"), 5)
            ' This is the last header column. A header table with 2 rows ends the loop after 54
            ' calls.
            dtEncabezado.Rows(index).Item("porcentajeasignado") = Sql2Vb(dtEncabezado.Rows(index).Item("porcentajeasignado"), 5)
        Next

        ' Every line-item row gets the same fixed set of columns, so the table must carry all of
        ' them even when a row leaves some empty. A DBNull cell is still passed to Sql2Vb like any
        ' other value.
        For index = 0 To dtDetalle.Rows.Count - 1
            ' A line-item row costs 69 Sql2Vb calls: 3 dates at 7 and 66 other columns at 5. A
            ' 10-row table therefore makes 690 calls. The loop has no Try block, so an exception
            ' from Sql2Vb itself stops the method just as a missing column does.
            dtDetalle.Rows(index).Item("Cantidad") = Sql2Vb(dtDetalle.Rows(index).Item("Cantidad"), 5)
            dtDetalle.Rows(index).Item("Precio") = Sql2Vb(dtDetalle.Rows(index).Item("Precio"), 5)
            dtDetalle.Rows(index).Item("porcentajedr") = Sql2Vb(dtDetalle.Rows(index).Item("porcentajedr"), 5)
            dtDetalle.Rows(index).Item("subtotal") = Sql2Vb(dtDetalle.Rows(index).Item("subtotal"), 5)
            dtDetalle.Rows(index).Item("impuesto") = Sql2Vb(dtDetalle.Rows(index).Item("impuesto"), 5)
            dtDetalle.Rows(index).Item("neto") = Sql2Vb(dtDetalle.Rows(index).Item("neto"), 5)
            dtDetalle.Rows(index).Item("drglobal") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal"), 5)
            dtDetalle.Rows(index).Item("costo") = Sql2Vb(dtDetalle.Rows(index).Item("costo"), 5)
            dtDetalle.Rows(index).Item("total") = Sql2Vb(dtDetalle.Rows(index).Item("total"), 5)
            dtDetalle.Rows(index).Item("precioajustado") = Sql2Vb(dtDetalle.Rows(index).Item("precioajustado"), 5)
            dtDetalle.Rows(index).Item("cantidadingreso") = Sql2Vb(dtDetalle.Rows(index).Item("cantidadingreso"), 5)
            dtDetalle.Rows(index).Item("precioingreso") = Sql2Vb(dtDetalle.Rows(index).Item("precioingreso"), 5)
            dtDetalle.Rows(index).Item("subtotalingreso") = Sql2Vb(dtDetalle.Rows(index).Item("subtotalingreso"), 5)
            dtDetalle.Rows(index).Item("impuestoingreso") = Sql2Vb(dtDetalle.Rows(index).Item("impuestoingreso"), 5)
            dtDetalle.Rows(index).Item("netoingreso") = Sql2Vb(dtDetalle.Rows(index).Item("netoingreso"), 5)
            dtDetalle.Rows(index).Item("drglobalingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobalingreso"), 5)
            dtDetalle.Rows(index).Item("totalingreso") = Sql2Vb(dtDetalle.Rows(index).Item("totalingreso"), 5)
            ' These dates sit among the amounts but still use 7, as every date column in this
            ' method does. Amounts, rates and percentages all use 5.
            dtDetalle.Rows(index).Item("fechavcto") = Sql2Vb(dtDetalle.Rows(index).Item("fechavcto"), 7)
            dtDetalle.Rows(index).Item("fechaentrega") = Sql2Vb(dtDetalle.Rows(index).Item("fechaentrega"), 7)
            ' The code is chosen per column, not by position. cantidadasignada sits between two
            ' dates but is still converted with 5.
            dtDetalle.Rows(index).Item("cantidadasignada") = Sql2Vb(dtDetalle.Rows(index).Item("cantidadasignada"), 5)
            ' This is the last of the three line-item dates. Everything after it in this loop uses
            ' 5.
            dtDetalle.Rows(index).Item("fecha") = Sql2Vb(dtDetalle.Rows(index).Item("fecha"), 7)
            dtDetalle.Rows(index).Item("cup") = Sql2Vb(dtDetalle.Rows(index).Item("cup"), 5)
            dtDetalle.Rows(index).Item("factorimpto") = Sql2Vb(dtDetalle.Rows(index).Item("factorimpto"), 5)
            dtDetalle.Rows(index).Item("preciobimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("preciobimoneda"), 5)
            dtDetalle.Rows(index).Item("subtotalbimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("subtotalbimoneda"), 5)
            dtDetalle.Rows(index).Item("impuestobimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("impuestobimoneda"), 5)
            dtDetalle.Rows(index).Item("netobimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("netobimoneda"), 5)
            dtDetalle.Rows(index).Item("totalbimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("totalbimoneda"), 5)
            dtDetalle.Rows(index).Item("preciolistap") = Sql2Vb(dtDetalle.Rows(index).Item("preciolistap"), 5)
            dtDetalle.Rows(index).Item("unimeddynamic") = Sql2Vb(dtDetalle.Rows(index).Item("unimeddynamic"), 5)
            ' Five numbered drglobal columns are converted here, separate from the unnumbered
            ' drglobal near the top of the loop. Both forms must exist in the table.
            dtDetalle.Rows(index).Item("drglobal1") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal1"), 5)
            dtDetalle.Rows(index).Item("drglobal2") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal2"), 5)
            dtDetalle.Rows(index).Item("drglobal3") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal3"), 5)
            dtDetalle.Rows(index).Item("drglobal4") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal4"), 5)
            dtDetalle.Rows(index).Item("drglobal5") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal5"), 5)
            ' The numbered ingreso columns mirror drglobal1 to drglobal5. Each one is still read
            ' from its own cell rather than derived from its plain counterpart.
            dtDetalle.Rows(index).Item("drglobal1ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal1ingreso"), 5)
            dtDetalle.Rows(index).Item("drglobal2ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal2ingreso"), 5)
            dtDetalle.Rows(index).Item("drglobal3ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal3ingreso"), 5)
            dtDetalle.Rows(index).Item("drglobal4ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal4ingreso"), 5)
            dtDetalle.Rows(index).Item("drglobal5ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal5ingreso"), 5)
            ' drglobalbimoneda is the unnumbered member of this set, and drglobal1bimoneda to
            ' drglobal5bimoneda follow it. All six are required columns.
            dtDetalle.Rows(index).Item("drglobalbimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobalbimoneda"), 5)
            dtDetalle.Rows(index).Item("drglobal1bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal1bimoneda"), 5)
            dtDetalle.Rows(index).Item("drglobal2bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal2bimoneda"), 5)
            dtDetalle.Rows(index).Item("drglobal3bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal3bimoneda"), 5)
            dtDetalle.Rows(index).Item("drglobal4bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal4bimoneda"), 5)
            dtDetalle.Rows(index).Item("drglobal5bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("drglobal5bimoneda"), 5)
            ' No porcentajedr1 column is read. The unnumbered porcentajedr converted near the top
            ' of the loop comes first in this series, which then runs from 2 to 5.
            dtDetalle.Rows(index).Item("porcentajedr2") = Sql2Vb(dtDetalle.Rows(index).Item("porcentajedr2"), 5)
            dtDetalle.Rows(index).Item("porcentajedr3") = Sql2Vb(dtDetalle.Rows(index).Item("porcentajedr3"), 5)
            dtDetalle.Rows(index).Item("porcentajedr4") = Sql2Vb(dtDetalle.Rows(index).Item("porcentajedr4"), 5)
            dtDetalle.Rows(index).Item("porcentajedr5") = Sql2Vb(dtDetalle.Rows(index).Item("porcentajedr5"), 5)
            ' The valporcentajedr series does start at 1. Together with its ingreso and bimoneda
            ' copies below, it makes 15 columns.
            dtDetalle.Rows(index).Item("valporcentajedr1") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr1"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr2") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr2"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr3") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr3"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr4") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr4"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr5") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr5"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr1ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr1ingreso"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr2ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr2ingreso"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr3ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr3ingreso"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr4ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr4ingreso"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr5ingreso") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr5ingreso"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr1bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr1bimoneda"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr2bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr2bimoneda"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr3bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr3bimoneda"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr4bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr4bimoneda"), 5)
            dtDetalle.Rows(index).Item("valporcentajedr5bimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("valporcentajedr5bimoneda"), 5)
            dtDetalle.Rows(index).Item("costobimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("costobimoneda"), 5)
            dtDetalle.Rows(index).Item("cupbimoneda") = Sql2Vb(dtDetalle.Rows(index).Item("cupbimoneda"), 5)
            ' montoasignado and montoasignado1 are two distinct columns, and each is converted
            ' independently.
            dtDetalle.Rows(index).Item("montoasignado") = Sql2Vb(dtDetalle.Rows(index).Item("montoasignado"), 5)
            dtDetalle.Rows(index).Item("montoasignado1") = Sql2Vb(dtDetalle.Rows(index).Item("montoasignado1"), 5)
        Next

        ' fechavcto and fechavctodocto are two separate date columns, both converted, so the
        ' payment table needs both.
        For index = 0 To dtPagos.Rows.Count - 1
            ' A payment row costs 9 calls: 2 dates at 7, cuenta at 8 and 6 columns at 5.
            dtPagos.Rows(index).Item("fechavcto") = Sql2Vb(dtPagos.Rows(index).Item("fechavcto"), 7)
            dtPagos.Rows(index).Item("monto") = Sql2Vb(dtPagos.Rows(index).Item("monto"), 5)
            ' montoingreso is converted independently of monto. Neither value is used to compute
            ' the other.
            dtPagos.Rows(index).Item("montoingreso") = Sql2Vb(dtPagos.Rows(index).Item("montoingreso"), 5)
            ' This is the only column in the method converted with 8. It holds the payment's
            ' account, not a date or an amount.
            dtPagos.Rows(index).Item("cuenta") = Sql2Vb(dtPagos.Rows(index).Item("cuenta"), 8)
            ' The cells before and after cuenta are independent, so moving cuenta's line within
            ' the loop changes nothing.
            dtPagos.Rows(index).Item("montobimoneda") = Sql2Vb(dtPagos.Rows(index).Item("montobimoneda"), 5)
            dtPagos.Rows(index).Item("ajustebimoneda") = Sql2Vb(dtPagos.Rows(index).Item("ajustebimoneda"), 5)
            dtPagos.Rows(index).Item("fechavctodocto") = Sql2Vb(dtPagos.Rows(index).Item("fechavctodocto"), 7)
            ' montopago and paridadpago are converted separately. Nothing here multiplies or
            ' divides one by the other.
            dtPagos.Rows(index).Item("montopago") = Sql2Vb(dtPagos.Rows(index).Item("montopago"), 5)
            dtPagos.Rows(index).Item("paridadpago") = Sql2Vb(dtPagos.Rows(index).Item("paridadpago"), 5)
        Next

        ' This table has no date columns, so every field here goes through 5.
        For index = 0 To dtValores.Rows.Count - 1
            ' A payment-value row costs 7 calls. When the table has zero rows, this loop makes no
            ' calls, and neither does any of the others.
            dtValores.Rows(index).Item("monto") = Sql2Vb(dtValores.Rows(index).Item("monto"), 5)
            dtValores.Rows(index).Item("montoingreso") = Sql2Vb(dtValores.Rows(index).Item("montoingreso"), 5)
            dtValores.Rows(index).Item("ajuste") = Sql2Vb(dtValores.Rows(index).Item("ajuste"), 5)
            ' The ingreso adjustment is read from its own cell, just as montoingreso is read apart
            ' from monto.
            dtValores.Rows(index).Item("ajusteingreso") = Sql2Vb(dtValores.Rows(index).Item("ajusteingreso"), 5)
            dtValores.Rows(index).Item("porcentaje") = Sql2Vb(dtValores.Rows(index).Item("porcentaje"), 5)
            dtValores.Rows(index).Item("ajustebimoneda") = Sql2Vb(dtValores.Rows(index).Item("ajustebimoneda"), 5)
            ' This is the last cell the method writes. If anything earlier threw, the method
            ' stopped before reaching here, and cells in later tables and rows keep their
            ' unconverted values.
            dtValores.Rows(index).Item("montobimoneda") = Sql2Vb(dtValores.Rows(index).Item("montobimoneda"), 5)
        Next

    End Function


#End Region

End Class
