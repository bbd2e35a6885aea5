Imports Xunit
Imports welreLix
Imports welreLix.elvavelBLPOSCore

''' <summary>
''' The totals of a sales document: each line's subtotal from quantity, price and discount, the
''' document's subtotal, bases and taxes per tax slot, the formulas of its type evaluated in the
''' order their references need, the total, and the global discount spread over the lines.
''' </summary>
Public Class CalculosTests

    ' Type "FV": IVA (19% of the IVA base, after the discount) and DESCUENTO (10% of the subtotal,
    ' spread over the lines by amount). IVA is listed first, though it reads DESCUENTO.
    Private Shared Function Documento(ParamArray lineas()() As Double) As elvavelDocumento
        ' With zero decimals, one currency throughout and parity 1, every expected amount below is
        ' a whole number with no conversion.
        Dim pg As New ElvavelParamGenerales
        pg.DecimalesMoneda = 0 : pg.DecimalesMonedaBase = 0 : pg.DecimalesPrecioMonedaBase = 0 : pg.DecimalesBim = 0
        pg.MonedaBase = "PESO" : pg.Bimoneda = "PESO" : pg.CollVigencia = New Collection
        Dim tipo As New ElvavelTipoDocumento
        tipo.TipoDocto = "FV" : tipo.ProrrateoConcepto = "MONTO"
        tipo.Formulas = New Collection
        ' Factor 1 adds IVA to the total and factor -1 subtracts DESCUENTO: 2000 - 200 + 342 =
        ' 2142 in the formulas test.
        tipo.Formulas.Add(Formula("IVA", 1, "(Base.IVA - DESCUENTO * Base.IVA / Base) * 0.19", 1, 0), "IVA")
        tipo.Formulas.Add(Formula("DESCUENTO", 2, "SubTotal * 0.1", -1, -1), "DESCUENTO")
        Dim d As New elvavelDocumento
        d.CurTipoDocto = tipo : d.Formulas = tipo.Formulas : d.ParamG = pg
        d.swValidaDocto = True : d.Moneda = "PESO" : d.Paridad = 1 : d.BNuevo = True
        d.calc = New DBCAlc
        ' Slot 1 is named IVA to match factor(1) on each line; "Base.IVA" in the formula sums only
        ' lines that carry that slot.
        d.calc.Set_Imptos2({"", "IVA", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
        d.calc.ParamGeneral = pg : d.calc.MonedaBase = "PESO"
        ' The calculator reads from and writes to the same object, both as its document and as its
        ' table.
        d.calc.documento = d : d.calc.DBtable = d
        ' Asserted here so every test starts from a formula list that compiled, with IVA placed
        ' after the DESCUENTO it reads.
        Assert.True(d.calc.Compile(tipo))
        Dim n As Integer
        ' Each array is {quantity, price, discount %, IVA flag}; lines are numbered from 1 in the
        ' order given, as Productos indexes them.
        For Each l In lineas
            n += 1
            d.Productos.Add(Linea(d, n, l(0), l(1), l(2), CInt(l(3))))
        Next
        Return d
    End Function

    Private Shared Function Formula(nombre As String, orden As Integer, expresion As String, factor As Integer, prorrateo As Integer) As ElvavelDefinicionFormulas
        Dim f As New ElvavelDefinicionFormulas
        f.Nombre = nombre : f.Orden = orden : f.Expresion = expresion : f.Factor = factor : f.Prorrateo = prorrateo
        f.Moneda = "PESO" : f.MonedaBase = "PESO"
        Return f
    End Function

    ' A line of cantidad at precio with a discount of porcentaje %, carrying IVA when iva is 1.
    Private Shared Function Linea(d As elvavelDocumento, n As Integer, cantidad As Double, precio As Double, porcentaje As Double, iva As Integer) As elvavelDocumentoD
        Dim p As New elvavelDocumentoD
        Dim prod As New elvavelProductos
        Dim factor(20) As Object
        ' All 21 slots start at 0, so a line carries no tax but IVA, and that only when the flag
        ' is 1.
        For i As Integer = 0 To 20 : factor(i) = 0 : Next
        factor(1) = iva
        prod.Prod_Factor = factor : prod.Prod_Unidad = "UN"
        p.Documento = d : p.ParamGeneral = d.ParamG : p.DefProd = prod
        ' The line gets its own copy of the factor array, apart from the one held by the product
        ' definition.
        p.Factor = factor.Clone : p.VImpuesto = New Object(20) {} : p.Linea = n
        p.swValidaProd = True
        p.producto = "P" & n : p.UnidadIngreso = "UN"
        p.CantidadIngreso = cantidad : p.PrecioIngreso = precio : p.PorcentajeDR1 = porcentaje
        ' Computes the line's subtotal, net and discount from the entered quantity, price and
        ' percentage; tests call it again after changing those.
        p.Calc_Update(p, d, d.calc, False)
        Return p
    End Function

    <Fact>
    Public Sub La_linea_toma_cantidad_por_precio_con_su_descuento()
        Dim d = Documento({3, 100, -10, 1})
        Dim l As elvavelDocumentoD = d.Productos(1)
        ' 3 × 100 = 300, less 10% gives 270; with no global discount the net equals the subtotal.
        Assert.Equal(270.0, l.SubTotalIngreso)
        Assert.Equal(270.0, l.NetoIngreso)
        Assert.Equal(-10.0, l.PorcentajeDR)
    End Sub

    ' The price list gives -2% for each whole 10 units, at most -10%; below 10 units, none.
    <Fact>
    Public Sub El_descuento_por_intervalo_sigue_a_la_cantidad_de_la_linea()
        Dim d = Documento({35, 100, 0, 1})
        Dim l As elvavelDocumentoD = d.Productos(1)
        ' 35 units hold three whole tens, so 3 × -2 = -6%, inside the -10% cap, and 3500 less 6%
        ' is 3290; at 5 units there is no whole ten, so 0% and 500.
        l.DefProd.Prod_LpIntervalo = 10 : l.DefProd.Prod_LPPorcInt = -2 : l.DefProd.Prod_LPMaxDesc = -10
        l.Calc_Update(l, d, d.calc, False)
        Assert.Equal(-6.0, l.PorcentajeDR1)
        Assert.Equal(3290.0, l.SubTotalIngreso)
        l.swValidaProd = True : l.CantidadIngreso = 5
        l.Calc_Update(l, d, d.calc, False)
        Assert.Equal(0.0, l.PorcentajeDR1)
        Assert.Equal(500.0, l.SubTotalIngreso)
    End Sub

    <Fact>
    Public Sub Las_formulas_se_calculan_en_el_orden_de_sus_referencias_y_suman_al_total()
        ' Subtotal 2 × 500 + 1000 = 2000 and DESCUENTO 10% = 200; IVA is (2000 - 200 × 2000 /
        ' 2000) × 0.19 = 342, correct only because DESCUENTO was worked out first.
        Dim d = Documento({2, 500, 0, 1}, {1, 1000, 0, 1})
        Assert.True(d.calc.CalculateAll())
        Assert.Equal(2000.0, d.calc.Subtotal)
        Assert.Equal(200.0, d.Formulas("DESCUENTO").Value)
        Assert.Equal(342.0, d.Formulas("IVA").Value)
        Assert.Equal(2142.0, d.calc.total)
    End Sub

    <Fact>
    Public Sub La_base_de_un_impuesto_suma_solo_las_lineas_que_lo_llevan()
        Dim d = Documento({1, 1000, 0, 1}, {1, 1000, 0, 0})
        Assert.True(d.calc.CalculateAll())
        ' IVA base 1000 of 2000; the discount of 200 takes 100 from it: (1000 - 100) * 19%.
        Assert.Equal(171.0, d.Formulas("IVA").Value)
        ' The line without IVA adds to the subtotal but not to the base: 2000 - 200 + 171 = 1971.
        Assert.Equal(1971.0, d.calc.total)
    End Sub

    <Fact>
    Public Sub El_descuento_global_se_reparte_entre_las_lineas_segun_su_monto()
        Dim d = Documento({3, 100, 0, 1}, {1, 100, 0, 1})
        Assert.True(d.calc.CalculateAll())
        Assert.Equal(-30.0, CType(d.Productos(1), elvavelDocumentoD).DRGlobalIngreso)
        Assert.Equal(-10.0, CType(d.Productos(2), elvavelDocumentoD).DRGlobalIngreso)
        Assert.Equal(270.0, CType(d.Productos(1), elvavelDocumentoD).TotalIngreso)
    End Sub

    <Fact>
    Public Sub Una_formula_lee_el_porcentaje_ingresado_y_decide_por_condicion()
        Dim d = Documento({2, 1000, 0, 1})
        ' PORC.RECARGO reads the formula's Porcentaje of 5: 2000 > 1000, so 2000 × 5 / 100 = 100
        ' and the total becomes 2142 + 100 = 2242.
        Dim f = Formula("RECARGO", 3, "IIf(SubTotal > 1000, SubTotal * PORC.RECARGO / 100, 0)", 1, 0)
        f.Porcentaje = 5
        d.CurTipoDocto.Formulas.Add(f, "RECARGO")
        ' The formula is added after the fixture compiled, so compiling again is needed before it
        ' counts.
        Assert.True(d.calc.Compile(d.CurTipoDocto))
        Assert.True(d.calc.CalculateAll())
        Assert.Equal(100.0, d.Formulas("RECARGO").Value)
        Assert.Equal(2242.0, d.calc.total)
        Dim l As elvavelDocumentoD = d.Productos(1)
        ' Half a unit gives a subtotal of 500, which fails the condition, so RECARGO drops to 0.
        l.swValidaProd = True : l.CantidadIngreso = 0.5
        l.Calc_Update(l, d, d.calc, False)
        Assert.True(d.calc.CalculateAll())
        Assert.Equal(0.0, d.Formulas("RECARGO").Value)
    End Sub

    <Fact>
    Public Sub Una_funcion_sirve_de_operando_en_una_expresion()
        Dim x As New XEval
        Dim codigo As Object = Nothing, valor As Object = Nothing
        ' Compile and Execute return 0 on success; MIN(2000, 1500) = 1500, and 1500 × 0.1 = 150.
        Assert.Equal(0L, x.Compile("MIN(2000, 1500) * 0.1", codigo))
        Assert.Equal(0L, x.Execute(codigo, valor))
        Assert.Equal(150.0, CDbl(valor))
    End Sub

    <Fact>
    Public Sub Funcion_y_operador_propios_sin_handle_los_calcula_el_host_por_su_nombre()
        Dim x As New XEval
        ' The host gets the name in h and the operands in p from index 1; setting e to 0 reports
        ' success.
        AddHandler x.CustomEval, Sub(h, p, ByRef v, ByRef c, ByRef e, ByRef m)
                                     If h = "DOBLE" Then v = p(1) * 2 : e = 0
                                     If h = "VECES" Then v = p(1) * p(2) : e = 0
                                 End Sub
        x.LoadFunction("DOBLE", "n", "n", 1, "Propia;Doble(Valor);El doble")
        x.LoadOperator("VECES", "n", "nn", 3, "Propia;Valor Veces Valor;Producto")
        Dim codigo As Object = Nothing, valor As Object = Nothing
        ' DOBLE(2.5) = 5 and 5 VECES 3 = 15, plus 1 gives 16; 20 would mean the addition had been
        ' done first.
        Assert.Equal(0L, x.Compile("DOBLE(2.5) VECES 3 + 1", codigo))
        Assert.Equal(0L, x.Execute(codigo, valor))
        Assert.Equal(16.0, CDbl(valor))
    End Sub

    <Fact>
    Public Sub Sin_formulas_compiladas_no_se_calcula()
        Dim d = Documento({1, 100, 0, 1})
        ' With no compiled list, Calculate returns False and SysErrorRow stays at -1.
        d.CurTipoDocto.Calculate_List = Nothing
        Assert.False(d.calc.Calculate())
        Assert.Equal(-1L, d.calc.SysErrorRow)
    End Sub
End Class
