Imports System.Data.SqlClient
Imports Xunit
Imports zennoTec
Imports Doc = brimeMex.brimeMex

''' <summary>
''' The document save of the POS layer (header, lines, formulas and payments in one transaction,
''' as the document business object runs it) and the load that reads it back.
''' </summary>
Public Class DocumentosTests
    ''' <summary>
    ''' Company code that scopes the rows these tests delete, insert and count, so a run touches
    ''' only its own data and starts from the same state.
    ''' </summary>
    Private Const Emp As String = "T37"

    Private Shared Function Contar(cn As SqlConnection, tabla As String) As Integer
        Using cmd As New SqlCommand("SELECT COUNT(*) FROM " & tabla & " WHERE Empresa = @e", cn)
            cmd.Parameters.AddWithValue("@e", Emp)
            ' ExecuteScalar returns the count as an Object, and CInt turns it into the Integer
            ' that the asserts compare.
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Opens a connection and resets the company's data, then inserts document type FV, its IVA
    ''' formula and product P1. The returned connection is open and belongs to the caller, which
    ''' disposes it through Using.
    ''' </summary>
    Private Shared Function Abrir() As SqlConnection
        Dim cn As New SqlConnection(TestDb.ConnectionString)
        cn.Open()
        ' The detail tables come before Documento in this list. TipoDocumentoFormula is not in it,
        ' so its rows outlive each run.
        For Each t In {"DocumentoV", "DocumentoP", "DocumentoD", "Documento", "TipoDocumento", "Producto", "CtaCte", "ProdBodegas"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Emision) VALUES (@p0, 'FV', 'N')", Emp)
        ' NOT EXISTS inserts the IVA formula only when the company has none yet, since the delete
        ' loop above leaves formulas in place.
        Ejecutar("INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, DistDescGlobal) SELECT @p0, 'FV', 'IVA', 0 WHERE NOT EXISTS (SELECT 1 FROM TipoDocumentoFormula WHERE Empresa = @p0)", Emp)
        ' P1 is the product that Linea gives every line unless a test changes it. Its Glosa is
        ' what a loaded line shows as its description.
        Ejecutar("INSERT INTO Producto (Empresa, Producto, Glosa, Unidad, Decimales) VALUES (@p0, 'P1', 'Tornillo', 'UN', 0)", Emp)
        Return cn
    End Function

    ''' <summary>
    ''' Builds a new line (bnuevo) for P1 in unit UN. Quantity and price go to both their stored and
    ''' entry fields, and subtotal, net and total are quantity × price; for example, 2 × 500 gives
    ''' 1000. Secuencia and Linea take the same number. Linea(0, 0, 0) serves as a blank slot for
    ''' loads to fill.
    ''' </summary>
    Private Shared Function Linea(secuencia As Integer, cantidad As Double, precio As Double) As Doc.IDocumentoD
        Dim p = Ficticio.Nuevo(Of Doc.IDocumentoD)()
        p.DefProd = Ficticio.Nuevo(Of Doc.IProductosLD)()
        p.bnuevo = True
        p.Secuencia = secuencia : p.Linea = secuencia : p.producto = "P1" : p.UnidadIngreso = "UN"
        p.Cantidad = cantidad : p.CantidadIngreso = cantidad : p.precio = precio : p.PrecioIngreso = precio
        p.Subtotal = cantidad * precio : p.Neto = cantidad * precio : p.Total = cantidad * precio
        p.Fecha = #3/5/2024# : p.FechaVcto = #3/5/2024# : p.FechaEntrega = #3/5/2024# : p.Vigente = "S"
        Return p
    End Function

    ''' <summary>
    ''' Builds a new FV document, correlativo 7 and number 1007, for account C1, with amounts that
    ''' agree: one line of 2 × 500 = 1000 net, an IVA formula of 190 at 19%, and one cash payment EF
    ''' of 1190 = 1000 + 190. Most tests start from this document.
    ''' </summary>
    Private Shared Function Documento(cn As SqlConnection) As Doc.Idocumento
        Dim d = Ficticio.Nuevo(Of Doc.Idocumento)()
        ' ConexionGL carries the test's open connection, and BNuevo marks the header as a new one.
        d.ConexionGL = cn : d.BNuevo = True
        d.Empresa = Emp : d.TipoDocto = "FV" : d.Correlativo = 7 : d.Numero = "1007" : d.ctacte = "C1" : d.IdCtacte = "C1"
        d.Fecha = #3/5/2024# : d.FechaVcto = #4/4/2024# : d.FechaComprobante = #3/5/2024# : d.FechaEstado = #3/5/2024# : d.FechaAprueb = #3/5/2024#
        d.Moneda = "CLP" : d.Paridad = 1 : d.Neto = 1000 : d.Subtotal = 1000 : d.total = 1190 : d.Vigencia = "S" : d.Aprobacion = "S"
        d.Productos.Add(Linea(1, 2, 500))
        Dim f = Ficticio.Nuevo(Of Doc.ITipoDocumentoFormula)()
        f.BNuevo = True : f.Nombre = "IVA" : f.Orden = 1 : f.Monto = 190 : f.MontoIngreso = 190 : f.Porcentaje = 19
        d.Formulas.Add(f)
        Dim pago = Ficticio.Nuevo(Of Doc.IDocumentoP)()
        pago.BNuevo = True : pago.CodigoPago = "EF" : pago.Tipopago = "EFECTIVO" : pago.Monto = 1190 : pago.MontoIngreso = 1190
        pago.FechaVcto = #3/5/2024# : pago.FechaVctoDocto = #3/5/2024# : pago.Linea = 1 : pago.LineaTipo = 1
        d.Pagos.Add(pago)
        Return d
    End Function

    ''' <summary>
    ''' Puts a document in the POS data-access object together with an empty document type and empty
    ''' general parameters. FechaSql holds SQL text, GetDate(), rather than a date value.
    ''' </summary>
    Private Shared Function Acceso(d As Doc.Idocumento) As elvavelPOSDA_Documentos
        Dim da As New elvavelPOSDA_Documentos
        da.Documento = d
        da.Curtipodocto = Ficticio.Nuevo(Of Doc.ITipoDocumento)()
        da.ParamGeneral = Ficticio.Nuevo(Of Doc.IParamGenerales)()
        da.ParamGeneral.FechaSql = "GetDate()"
        Return da
    End Function

    ' Runs the steps in the order and with the rollback of the document business object's save.
    Private Shared Function Grabar(da As elvavelPOSDA_Documentos, cn As SqlConnection) As Boolean
        ' msg receives the message of a failing step. Grabar reports only success or failure.
        Dim msg As String = ""
        da.BeginTransaccion(cn)
        ' AndAlso stops at the first step that does not return "1", so later steps never run after
        ' a failure and control falls through to the rollback.
        If da.SaveDocumentos(msg, False) = "1" AndAlso da.SaveProductos(msg) = "1" AndAlso da.SaveFormulas(msg) = "1" AndAlso da.SavePagos(msg) = "1" Then
            da.CommitTransaccion()
            Return True
        End If
        ' Undoes everything the earlier steps wrote inside the transaction begun above, including
        ' a header that was already saved.
        da.RollbackTransaccion()
        Return False
    End Function

    <Fact>
    Public Sub Un_documento_grabado_se_lee_igual_con_lineas_formulas_y_pagos()
        Using cn = Abrir()
            ' The save must succeed before anything can be read back. Building, wrapping and
            ' saving happen in one chained call.
            Assert.True(Grabar(Acceso(Documento(cn)), cn))

            ' A second, empty document holds only the keys used to find the saved header: company,
            ' FV, account C1 and number 1007. Correlativo is left unset and comes back from the
            ' load.
            Dim l = Ficticio.Nuevo(Of Doc.Idocumento)()
            l.ConexionGL = cn : l.Empresa = Emp : l.TipoDocto = "FV" : l.ctacte = "C1" : l.Numero = "1007"
            Dim da = Acceso(l)
            Assert.Equal("1"c, da.LoadDocumento2())
            ' The header read back matches what Documento saved: correlativo 7 (a Long), both
            ' dates, account C1, currency CLP and total 1190. Both arrays are Object arrays, so
            ' the values are compared item by item.
            Assert.Equal({7L, #3/5/2024#, #4/4/2024#, CObj("C1"), CObj("CLP"), 1190.0}, New Object() {l.Correlativo, l.Fecha, l.FechaVcto, l.IdCtacte, l.Moneda, l.total})

            ' The load fills line objects already in the collection, one blank a saved row, so one
            ' blank goes in for the one saved line.
            l.Productos.Add(Linea(0, 0, 0))
            Assert.Equal("1"c, da.LoadProductos(False, "", "", ""))
            ' LoadProductos leaves its rows in ReturnDS, and CargarColeccionProductos copies them
            ' into the blank lines.
            da.CargarColeccionProductos(da.ReturnDS)
            ' A VB Collection is 1-based, so item 1 is the first line.
            Dim p As Doc.IDocumentoD = l.Productos(1)
            ' Descripcion reads back as Tornillo, the Glosa of P1 in Producto, although Linea
            ' never sets a description.
            Assert.Equal({CObj("P1"), 1L, 2.0, 500.0, 1000.0, "Tornillo"}, New Object() {p.producto, p.Secuencia, p.Cantidad, p.precio, p.Subtotal, p.Descripcion})

            Dim f = Ficticio.Nuevo(Of Doc.ITipoDocumentoFormula)()
            ' Only the name is given. BNuevo starts True so the assert can show that the load
            ' turned it False.
            f.Nombre = "IVA" : f.BNuevo = True
            l.Formulas.Add(f)
            Assert.Equal("1"c, da.LoadFormulas())
            da.CargarColeccionFormulas(da.ReturnDS, l.Formulas)
            ' 190 and 19 are the amount and percentage that Documento saved for IVA.
            Assert.Equal({190.0, 19.0, CObj(False)}, New Object() {f.Monto, f.Porcentaje, f.BNuevo})

            ' One blank payment slot for the one cash payment saved.
            l.Pagos.Add(Ficticio.Nuevo(Of Doc.IDocumentoP)())
            Assert.Equal("1"c, da.LoadPagos("EF"))
            da.CargarColeccionPagos(da.ReturnDS, l.Pagos, New Collection)
            Dim pago As Doc.IDocumentoP = l.Pagos(1)
            Assert.Equal({CObj("EFECTIVO"), 1190.0, 1L}, New Object() {pago.Tipopago, pago.Monto, pago.Linea})
        End Using
    End Sub

    <Fact>
    Public Sub Si_falla_una_linea_no_queda_nada_del_documento()
        Using cn = Abrir()
            Dim d = Documento(cn)
            ' Adds a second line that repeats Secuencia 1 of the existing one. The test expects
            ' the line save to fail after the header step has run.
            d.Productos.Add(Linea(1, 3, 10))
            Assert.False(Grabar(Acceso(d), cn))
            ' Zero headers and zero lines show that the rollback also removed the header written
            ' by the first step.
            Assert.Equal({0, 0}, {Contar(cn, "Documento"), Contar(cn, "DocumentoD")})
        End Using
    End Sub
    <Fact>
    Public Sub Los_pagos_con_tarjeta_y_los_de_efectivo_se_graban_todos()
        Using cn = Abrir()
            Dim d = Documento(cn)
            Dim tarjeta = Ficticio.Nuevo(Of Doc.IDocumentoP)()
            tarjeta.BNuevo = True : tarjeta.CodigoPago = "TC" : tarjeta.Tipopago = "TARJETA" : tarjeta.Monto = 500 : tarjeta.MontoIngreso = 500
            tarjeta.FechaVcto = #3/5/2024# : tarjeta.FechaVctoDocto = #3/5/2024# : tarjeta.Linea = 2 : tarjeta.LineaTipo = 1
            ' The card payment goes in PagosT, apart from the cash payment in Pagos. SavePagos
            ' must write from both, so one EF and one TC give the two rows counted below.
            d.PagosT.Add(tarjeta)
            Assert.True(Grabar(Acceso(d), cn))
            Assert.Equal(2, Contar(cn, "DocumentoP"))
        End Using
    End Sub

    <Fact>
    Public Sub Cada_linea_leida_guarda_los_factores_de_impuesto_de_su_producto()
        Using cn = Abrir()
            ' P2 sets Factor1 to 1. P1, inserted by Abrir without Factor1, is expected to read
            ' back 0.
            Ejecutar("INSERT INTO Producto (Empresa, Producto, Glosa, Unidad, Decimales, Factor1) VALUES (@p0, 'P2', 'Tuerca', 'UN', 0, 1)", Emp)
            Dim d = Documento(cn)
            Dim p2 = Linea(2, 1, 10)
            p2.producto = "P2"
            d.Productos.Add(p2)
            Assert.True(Grabar(Acceso(d), cn))

            Dim l = Ficticio.Nuevo(Of Doc.Idocumento)()
            l.ConexionGL = cn : l.Empresa = Emp : l.TipoDocto = "FV" : l.ctacte = "C1" : l.Numero = "1007"
            Dim da = Acceso(l)
            Assert.Equal("1"c, da.LoadDocumento2())
            ' Two blank slots for the two saved lines. The assert expects P1 as item 1 and P2 as
            ' item 2.
            l.Productos.Add(Linea(0, 0, 0)) : l.Productos.Add(Linea(0, 0, 0))
            Assert.Equal("1"c, da.LoadProductos(False, "", "", ""))
            da.CargarColeccionProductos(da.ReturnDS)
            Dim l1 As Doc.IDocumentoD = l.Productos(1), l2 As Doc.IDocumentoD = l.Productos(2)
            ' Each line's Factor(1) mirrors Factor1 of its own product: 0 for P1 and 1 for P2.
            Assert.Equal({CObj("P1"), 0, CObj("P2"), 1}, New Object() {l1.producto, l1.Factor(1), l2.producto, l2.Factor(1)})
        End Using
    End Sub

    ' Check_Credito adds the unposted balance and the projected one: equal amounts both count.
    <Fact>
    Public Sub El_saldo_de_credito_suma_lo_no_contabilizado_y_lo_proyectado()
        Using cn = Abrir()
            ' An FV document of 1000 for C1 that counts only in the posted amount: FactorMonto 1,
            ' FactorMontoProyectado 0.
            Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, IdCtaCte, TipoCtaCte, Centraliza, Aprobacion, Vigencia, FactorMonto, FactorMontoProyectado, PorcentajeAsignado, Total) VALUES (@p0, 'FV', 1, '1', 'C1', 'Cliente', '', 'S', 'S', 1, 0, 0, 1000)", Emp)
            ' An NV document of 1000 for C1 that counts only in the projected amount: FactorMonto
            ' 0, FactorMontoProyectado 1.
            Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, IdCtaCte, TipoCtaCte, Centraliza, Aprobacion, Vigencia, FactorMonto, FactorMontoProyectado, PorcentajeAsignado, Total) VALUES (@p0, 'NV', 1, '1', 'C1', 'Cliente', '', 'S', 'S', 0, 1, 0, 1000)", Emp)
            Dim cc As New elvavelPOSDA_Ctacte
            cc.CtaCte = Ficticio.Nuevo(Of Doc.ICtaCte)()
            cc.CtaCte.ConexionGL = cn : cc.CtaCte.Empresa = Emp : cc.CtaCte.Id = "C1"
            Dim saldo As Double = 0
            ' saldo is passed in at 0 and read after the call, so Check_Credito writes the balance
            ' into it.
            Assert.Equal("1"c, cc.Check_Credito("C1", "", 0, "FV", "999", saldo, #1/1/2024#))
            ' 1000 from the FV row plus 1000 from the NV row gives 2000.
            Assert.Equal(2000.0, saldo)
        End Using
    End Sub

    ' A SAP branch reads the account by its code alone, with what its account table holds.
    <Fact>
    Public Sub Una_cuenta_de_sucursal_Sap_se_lee_por_su_codigo()
        Using cn = Abrir()
            Ejecutar("INSERT INTO CtaCte (Empresa, TipoCtaCte, CtaCte, RazonSocial, Ciudad, LimiteCredito) VALUES (@p0, 'CLIENTE', 'S37', 'Ferreteria Sur', 'Temuco', 5000)", Emp)
            Dim cc As New elvavelPOSDA_Ctacte
            cc.CtaCte = Ficticio.Nuevo(Of Doc.ICtaCte)()
            ' With EsSap set and no Id given, the account is found from the code and type passed
            ' to LoadCtaCte.
            cc.CtaCte.ConexionGL = cn : cc.CtaCte.Empresa = Emp : cc.CtaCte.EsSap = True
            Assert.Equal("1"c, cc.LoadCtaCte("S37", "CLIENTE"))
            ' Name, city and credit limit 5000 come straight from the CtaCte row inserted above.
            Assert.Equal({CObj("Ferreteria Sur"), "Temuco", 5000.0}, New Object() {cc.CtaCte.RazonSocial, cc.CtaCte.Ciudad, cc.CtaCte.LimiteCredito})
        End Using
    End Sub

    ' As the business object's Program_Write_Previo runs it after the lines are saved: the origin
    ' line takes the quantity, and an origin with nothing left pending is closed.
    <Fact>
    Public Sub Tomar_todo_el_saldo_cierra_el_documento_de_origen()
        Using cn = Abrir()
            ' The origin NV header, still in force (Vigencia S). Its Vigencia is what the test
            ' checks.
            Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, Vigencia, Aprobacion) VALUES (@p0, 'NV', 1, '101', 'S', 'S')", Emp)
            ' The origin line has 5 ordered, of which 2 are already taken, leaving 3 pending.
            Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Producto, Cantidad, CantidadAsignada) VALUES (@p0, 'NV', 1, 1, 'P1', 5, 2)", Emp)
            Dim da = Acceso(Documento(cn))
            ' The new line takes 3 units, the whole pending amount: 2 + 3 = 5.
            Dim p = Linea(1, 3, 10)
            ' These three fields point the new line at NV, correlativo 1, secuencia 1.
            p.TipodoctoOrigen = "NV" : p.CorrelativoOrigen = 1 : p.SecuenciaOrigen = 1
            ' SavePrevios collects the origin documents it touches in previos.
            ' SavePreviosEncabezado then works on the first of them.
            Dim previos As New Collection, msg As String = ""
            ' Both steps run inside one transaction, which is committed before the check.
            da.BeginTransaccion(cn)
            Assert.True(da.SavePrevios(p, previos, False, 1, msg, False, False))
            Assert.True(da.SavePreviosEncabezado(msg, previos(1)))
            da.CommitTransaccion()
            ' Joins headers to their lines for the test company. Only the NV document exists,
            ' because the FV document here is never saved.
            Using cmd As New SqlCommand("SELECT h.Vigencia, d.CantidadAsignada FROM Documento h, DocumentoD d WHERE d.Empresa = h.Empresa and d.TipoDocto = h.TipoDocto and d.Correlativo = h.Correlativo and h.Empresa = @e", cn)
                cmd.Parameters.AddWithValue("@e", Emp)
                Using r = cmd.ExecuteReader()
                    r.Read()
                    ' CantidadAsignada 5 now equals Cantidad 5, so nothing is pending and the
                    ' header's Vigencia is N.
                    Assert.Equal({CObj("N"), 5.0}, New Object() {r(0), CDbl(r(1))})
                End Using
            End Using
        End Using
    End Sub

    ' A line read back takes its origin's expiry date from the origin line, not its own.
    <Fact>
    Public Sub Una_linea_leida_toma_el_vencimiento_de_su_linea_de_origen()
        Using cn = Abrir()
            ' Only an origin line is inserted, with no NV header, and its FechaVcto differs from
            ' the document's.
            Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Producto, Cantidad, CantidadAsignada, FechaVcto) VALUES (@p0, 'NV', 1, 1, 'P1', 5, 0, @p1)", Emp, #6/30/2024#)
            Dim d = Documento(cn)
            ' Reuses the document's own line so that the saved line points at that origin.
            Dim p As Doc.IDocumentoD = d.Productos(1)
            p.TipodoctoOrigen = "NV" : p.CorrelativoOrigen = 1 : p.SecuenciaOrigen = 1
            Assert.True(Grabar(Acceso(d), cn))

            Dim l = Ficticio.Nuevo(Of Doc.Idocumento)()
            l.ConexionGL = cn : l.Empresa = Emp : l.TipoDocto = "FV" : l.ctacte = "C1" : l.Numero = "1007"
            Dim da = Acceso(l)
            Assert.Equal("1"c, da.LoadDocumento2())
            l.Productos.Add(Linea(0, 0, 0))
            Assert.Equal("1"c, da.LoadProductos(False, "", "", ""))
            da.CargarColeccionProductos(da.ReturnDS)
            Dim r As Doc.IDocumentoD = l.Productos(1)
            ' FechaVcto keeps the value Linea gave it, while FechaVctoOrigen carries the origin
            ' line's date.
            Assert.Equal({#3/5/2024#, #6/30/2024#}, {r.FechaVcto, r.FechaVctoOrigen})
        End Using
    End Sub

    ' SaveProductosKit writes a stored line that was modified.
    <Fact>
    Public Sub Grabar_el_kit_actualiza_las_lineas_modificadas()
        Using cn = Abrir()
            Dim d = Documento(cn)
            Assert.True(Grabar(Acceso(d), cn))
            Dim p As Doc.IDocumentoD = d.Productos(1)
            ' After the first save, everything is marked as stored. SysProductosModif flags the
            ' one line as changed so that SaveProductosKit writes it over the stored row.
            d.BNuevo = False : p.bnuevo = False : p.SysProductosModif = True
            ' 4 × 500 = 2000, the new subtotal and total.
            p.Cantidad = 4 : p.Subtotal = 2000 : p.Total = 2000
            Dim da = Acceso(d), msg As String = ""
            da.BeginTransaccion(cn)
            Assert.Equal("1"c, da.SaveProductosKit(msg))
            da.CommitTransaccion()
            ' DocumentoD holds a single row for the company, so selects without a line key read
            ' that row.
            Assert.Equal({4.0, 2000.0}, {CDbl(Ejecutar("SELECT Cantidad FROM DocumentoD WHERE Empresa = @p0", Emp)), CDbl(Ejecutar("SELECT SubTotal FROM DocumentoD WHERE Empresa = @p0", Emp))})
        End Using
    End Sub

    ' A stamp that no longer matches (another user saved the document since) writes nothing.
    <Fact>
    Public Sub Anular_con_un_sello_viejo_no_toca_las_lineas()
        Using cn = Abrir()
            Dim d = Documento(cn)
            Assert.True(Grabar(Acceso(d), cn))
            ' Vigencia A asks to annul. SysStamp is given a fixed old value that cannot equal the
            ' stamp the save left.
            d.BNuevo = False : d.Vigencia = "A" : d.SysStamp = "2000-01-01 00:00:00.000"
            Dim msg As String = ""
            ' Program_Write_Locked returns "2", not "1", and fills msg.
            Assert.Equal("2"c, Acceso(d).Program_Write_Locked(msg, True))
            ' The line's Vigente stays S, as Linea set it.
            Assert.Equal({CObj("El documento fue modificado por otro usuario"), "S"}, {msg, Ejecutar("SELECT Vigente FROM DocumentoD WHERE Empresa = @p0", Emp)})
        End Using
    End Sub

    ' A product with stock in a lot: the lot's row is read and the reader closed.
    <Fact>
    Public Sub Los_lotes_con_stock_se_leen()
        Using cn = Abrir()
            ' A GR line with FactorInventario 1 holds 5 units of P1 in lot L7 at warehouse B1.
            Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Producto, Cantidad, CantidadAsignada, FactorInventario, Lote, Bodega, Vigente, Fecha) VALUES (@p0, 'GR', 1, 1, 'P1', 5, 0, 1, 'L7', 'B1', 'S', @p1)", Emp, #3/1/2024#)
            Dim da = Acceso(Documento(cn))
            Assert.Equal("True", da.ObtenerLotes(0, "P1"))
            ' A second command on the same connection runs only after the reader ObtenerLotes used
            ' is closed. The single row shows the read changed nothing.
            Assert.Equal(1, Contar(cn, "DocumentoD"))
        End Using
    End Sub

    ' LeerTipoDoctos2 keeps each document type of the company in its own object.
    <Fact>
    Public Sub Cada_tipo_de_documento_leido_guarda_sus_valores()
        Using cn = Abrir()
            ' Adds NV and GD alongside the FV type that Abrir inserted.
            Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Clase) VALUES (@p0, 'NV', 'Nota de Venta'), (@p0, 'GD', 'Guia')", Emp)
            Dim td As New welreLix.elvavelBLPOSCore.ElvavelTipoDocumento
            td.ConexionGL = cn : td.Empresa = Emp
            ' LeerTipoDoctos2 fills the object it is handed, here the same object, and
            ' DBTipoDoctos is keyed by type code.
            td.LeerTipoDoctos2(td)
            ' GD's Clase Guia shows that each entry holds its own row's values.
            Assert.Equal({"FV", "NV", "GD", "Guia"}, {td.DBTipoDoctos("FV").TipoDocto, td.DBTipoDoctos("NV").TipoDocto, td.DBTipoDoctos("GD").TipoDocto, td.DBTipoDoctos("GD").Clase})
        End Using
    End Sub

    ' With parameters kept per warehouse, LeerTipoDoctos loads where each product lies in its warehouse.
    <Fact>
    Public Sub Con_parametros_por_bodega_se_leen_las_ubicaciones_de_los_productos()
        Using cn = Abrir()
            Ejecutar("INSERT INTO ProdBodegas (Empresa, Bodega, Producto, Ubicacion) VALUES (@p0, 'B1', 'P1', 'A1')", Emp)
            Dim td As New welreLix.elvavelBLPOSCore.ElvavelTipoDocumento
            td.ConexionGL = cn : td.Empresa = Emp
            td.ParamGeneral = New welreLix.elvavelBLPOSCore.ElvavelParamGenerales
            ' Locations are read only with ParamXBodega on. TipoDoctoUbic names the location
            ' document type UB.
            td.ParamGeneral.ParamXBodega = True : td.ParamGeneral.TipoDoctoUbic = "UB"
            td.LeerTipoDoctos(td, "ana")
            ' The key joins UB, 999, warehouse B1 and product P1 with slashes.
            Assert.Equal("A1", td.UbicacionesBodega("UB/999/B1/P1").Ubicacion)
        End Using
    End Sub

    ' A location document that lists a product twice in one warehouse gives it one location.
    <Fact>
    Public Sub Un_producto_en_dos_lineas_de_un_documento_de_ubicaciones_tiene_una_ubicacion()
        Using cn = Abrir()
            Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Clase) VALUES (@p0, 'UB', 'Ubicaciones (i)')", Emp)
            Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero) VALUES (@p0, 'UB', 1, '1')", Emp)
            ' Two lines of one UB document with the same product, warehouse and location.
            Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Producto, Bodega, Ubicacion) VALUES (@p0, 'UB', 1, 1, 'P1', 'B1', 'A1'), (@p0, 'UB', 1, 2, 'P1', 'B1', 'A1')", Emp)
            Dim td As New welreLix.elvavelBLPOSCore.ElvavelTipoDocumento
            td.ConexionGL = cn : td.Empresa = Emp
            Dim da As New elvavelPOSDA_TipoDocto
            da.TipoDocumento = td
            Assert.Equal("1"c, da.LoadUbicacionesBodega(False, "UB"))
            ' One empty location a row, as LeerTipoDoctos hands the collection to the load.
            td.UbicacionesBodega.Add(New welreLix.elvavelBLPOSCore.ElvavelUbicacionesBodega)
            ' Two blank slots, one for each row that the load returned.
            td.UbicacionesBodega.Add(New welreLix.elvavelBLPOSCore.ElvavelUbicacionesBodega)
            da.CargarColeccionUbicacionesBodega(da.ReturnDS)
            ' Two rows end as one entry, keyed UB/1/B1/P1, with location A1.
            Assert.Equal({CObj(1), "A1"}, New Object() {td.UbicacionesBodega.Count, td.UbicacionesBodega("UB/1/B1/P1").Ubicacion})
        End Using
    End Sub
End Class
