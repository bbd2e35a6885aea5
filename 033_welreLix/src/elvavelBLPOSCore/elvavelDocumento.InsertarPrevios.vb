' Copies the pending lines of an earlier document, identified by type, number and correlative,
' into a point-of-sale document. When the target had no lines before the call, it also copies the
' earlier document's header, payments and editable formula values. The data-access object DA is
' pointed at the target document and loads each part into its ReturnDS dataset. Objects created
' here beforehand, one per row, are then filled by the matching Cargar... call. Each loaded line
' must pass AgregarproductoPrevio before it is added, and rejected lines are reported in message
' boxes. Text comparison mode makes the payment-code and currency matches case-insensitive.
Option Compare Text

#Region "Imports"

Imports welreLix.elvavelBLComercialCore
Imports welreLix.ElvavelGeneral
Imports zennoTec

#End Region

Namespace elvavelBLPOSCore


	Partial Public Class elvavelDocumento
		Implements brimeMex.brimeMex.Idocumento
		Implements brimeMex.brimeMex.IVigencia




#Region "OCX"

		''Attributos que deberían tener los documentos ocx para acceder a la funcionalidad del punto de ventas
#Region "Cargar Documentos previos"
		''**********************************************************************************************************************************
		''Rutina para Agregar Nuevos productos o formulas previas

		Public Function InsertarPrevios(ByVal Documento As elvavelDocumento, ByVal ptipodocto As String, ByVal pNumero As String, ByVal pcorrelativo As Long, ByVal Preciodp As Boolean) As Boolean
			' Lines go into Documento, while some steps read state of Me (its line count,
			' payments, price list and calc); returns True only when at least one line was
			' inserted.
			Dim DA As New elvavelPOSDA_Documentos
			Dim LF_Formulas As ElvavelDefinicionFormulas
			Dim NumProductos As Long
			Dim i As Long, j As Long
			Dim I_SW As Boolean
			Dim MsgProductos As String
			Dim cantFormulas As Long

			' Line count before anything is added; zero means the document started empty, which is
			' the only case where the source header and payments are copied below.
			NumProductos = Productos.Count
			Dim vl_ds As DataSet
			Dim n As Integer
			Dim Mlistaprecio As String
			Dim ListaPrec As Long
			Dim ListaPrecProd As Long
			''Formulas
			Dim comas As String
			Dim x As Integer
			Dim cantProd As Integer
			Dim sw As Boolean
			Dim LD_Detalle As elvavelDocumentoD
			Dim LColDetalle As Collection
			Dim LColSaldos As Collection
			Dim LC_Salida As Char
			Dim Pagos_SW As Boolean
			Dim MltPago As elvavelDocumentoP
			Dim Paridadpago As Double
			Dim cantidadproductos As Long

			Dim Detalleswf As Boolean
			' The result is only handed on to the formula loader at the end.
			Detalleswf = BuscaDoctoDetails(ptipodocto, pcorrelativo)

			''Productos
			DA.Documento = Documento
			DA.Curtipodocto = Documento.CurTipoDocto
			' The price list name and id left in Mlistaprecio and ListaPrec later decide which
			' list prices the lines and whether the document adopts that list; an empty name is
			' treated as no list.
			LC_Salida = DA.LoadListaPrecioPrecedente(ptipodocto, pcorrelativo, Mlistaprecio, ListaPrec)

			' Loading the source currency is best effort: any exception is swallowed and insertion
			' continues.
			If Preciodp Then
				Try
				DA.LoadDocumentoPrevioMoneda(ptipodocto, pNumero, pcorrelativo)
				Catch ex As Exception
				End Try
			End If
			' cantProd is the 1-based position the first inserted line will take, e.g. 3 existing
			' lines give 4.
			If Documento.Productos Is Nothing Then
				Documento.Productos = New Collection
				cantProd = 1
			Else
				cantProd = Documento.Productos.Count + 1
			End If

			' Balances of the source lines feed both the line loader and the acceptance check
			' below.
			Get_SaldosOrigen(Documento, LColSaldos, False)
			LC_Salida = DA.LoadProductosPrevios(ptipodocto, pNumero, pcorrelativo, Mlistaprecio <> "", Preciodp, ListaPrec, Documento.TD_ProdFields, Documento.TD_AuxFields)

			LColDetalle = New Collection
			If LC_Salida = ReturnOk Then
				vl_ds = DA.ReturnDS
				n = vl_ds.Tables(0).Rows.Count

				' One empty detail per returned row, already tied to the source document and the
				' cash desk warehouse, for CargarColeccionProductosPrevios to fill.
				For i = 1 To n
					LD_Detalle = New elvavelDocumentoD
					LD_Detalle.TipodoctoOrigen = ptipodocto
					LD_Detalle.CorrelativoOrigen = pcorrelativo
					LD_Detalle.ParamGeneral = ParamG
					LD_Detalle.Documento = Documento
					LD_Detalle.calc = Documento.calc
					LD_Detalle.detalle = LD_Detalle
					LD_Detalle.NumeroOrigen = pNumero
					LD_Detalle.Bodega = CurCajaPOS.BodegaC
					LD_Detalle.InicializarValores()
					LColDetalle.Add(LD_Detalle)
				Next

				DA.Documento = Documento
				DA.CargarColeccionProductosPrevios(LColDetalle, LColSaldos, vl_ds, cantProd, CurTipoDocto.DetalleSimple, Preciodp)

				For x = 1 To LColDetalle.Count
					' The source's list prices the line only when its document type uses price
					' lists and Preciodp is set; otherwise the current ListaPrecioID is used.
					If DbTipoDocto.DBTipoDoctos(ptipodocto).ListaPrecio And Preciodp Then
						ListaPrecProd = ListaPrec
					Else
						ListaPrecProd = ListaPrecioID
					End If

					' AgregarproductoPrevio decides whether the line is kept and may add text to
					' MsgProductos, which is shown at the end.
					If AgregarproductoPrevio(Documento, LColDetalle(x), LColSaldos, ListaPrecProd, MsgProductos) Then
						LD_Detalle = New elvavelDocumentoD

						LD_Detalle.DefProd = New elvavelProductos
						LD_Detalle = LColDetalle(x)

						' When both document types track locations and the location is not valid
						' for the line's warehouse, the location is cleared and the line is still
						' kept.
						If DbTipoDocto.DBTipoDoctos(ptipodocto).produbicacion And CurTipoDocto.ProdUbicacion Then
							sw = Not LD_Detalle.ValidarUbicacion(LD_Detalle.Bodega, LColDetalle(x).ubicacion)
							If sw Then LD_Detalle.Ubicacion = ""
						End If

						LD_Detalle.swValidaProd = True

						' The carried price becomes the product's sale price, and the entry price
						' is recorded as the system price before PostInsertFrom completes the
						' line.
						LD_Detalle.DefProd.Prod_PrecioVenta = LD_Detalle.precio

						LD_Detalle.PrecioIngresoSist = LD_Detalle.PrecioIngreso
						LD_Detalle.PostInsertFrom(True, False)
						Documento.Productos.Add(LD_Detalle)
						cantidadproductos += 1
						I_SW = True
					End If
				Next
			End If
			Dim fI As Integer

			' Count of rejected lines, e.g. 5 loaded and 3 added give 2; the warning appears only
			' if MsgProductos also has text.
			fI = LColDetalle.Count - cantidadproductos
			If fI > 0 And Len(MsgProductos) <> 0 Then
				MsgBox("" & Trim(fI) & " item(s) de producto(s) no se insertarán el el documento, posiblemente sean de tipo de producto no soportado por el documento o ya estén saldados. ", MsgBoxStyle.Information, NombreAPP)
			End If

			' The header is copied only into a document that had no lines before this call.
			If I_SW And NumProductos = 0 Then
				LC_Salida = DA.LoadDocumentoPrevioEncabezado(ptipodocto, pNumero, pcorrelativo, Mlistaprecio, Preciodp)
				' The source price list is adopted only if this document type uses lists, the
				' document has no list or is new, the source had one and Preciodp is set.
				If CurTipoDocto.ListaPrecio And (Documento.ListaPrecio = "" Or Documento.BNuevo) And Mlistaprecio <> "" And Preciodp Then
					Me.ListaPrecio = Mlistaprecio
					Me.LPrecio_Find(Me.Fecha, Me.ListaPrecio, ListaPrec, False)
				End If
			End If

			' Payments are copied only when lines went into an empty document, none of the three
			' payment collections has entries and the document type's payment kind is not N.
			If I_SW And NumProductos = 0 And (Pagos.Count = 0 And PagosE.Count = 0 And PagosT.Count = 0) And CurTipoDocto.Tipopago <> "N" Then
				''Cargar PAGOS en cheques.
				If cajaA.TipoPagoCheque <> "" Then
					' Each payment kind configured on the cash desk replaces its collection and
					' creates one payment per returned row, which CargarColeccionPagosPrevios then
					' fills.
					Documento.Pagos = New Collection

					LC_Salida = DA.LoadDocumentoPrevioPagos(ptipodocto, pNumero, pcorrelativo, cajaA.TipoPagoCheque)

					If LC_Salida = ReturnOk Then
						vl_ds = DA.ReturnDS
						n = vl_ds.Tables(0).Rows.Count

						For i = 1 To n
							MltPago = New elvavelDocumentoP
							MltPago.Documento = Me
							MltPago.Paramg = ParamG
							Documento.Pagos.Add(MltPago)
						Next
						DA.Documento = Documento
						DA.CargarColeccionPagosPrevios(vl_ds, Documento.Pagos, cajaA.CondPagoCaja)
						' If a payment's condition has its own currency, the amount is converted:
						' MontoIngreso 100, Paridad 1 and a payment parity of 4 give MontoPago 25,
						' rounded to DecimalesPago, and a zero parity divides by 1. Otherwise the
						' payment keeps the document currency and amount.
						For x = 1 To Documento.Pagos.Count
							For j = 1 To cajaA.CondPagoCaja.Count
								If Pagos(x).CodigoPago = cajaA.CondPagoCaja(j).codigo Then
									If cajaA.CondPagoCaja(j).Moneda <> "" Then
										Pagos(x).MonedaPago = cajaA.CondPagoCaja(j).Moneda
										' The payment parity is updated only when Setea_MonedaPago
										' returns True; otherwise the loaded value is used in the
										' division.
										If ParamG.Setea_MonedaPago(ParamComercial, cajaA.CondPagoCaja(j).Moneda, Me.Fecha, Paridadpago) Then
											Pagos(x).Paridadpago = Paridadpago
										End If
										Pagos(x).MontoPago = FuncGeneral.RoundB((Pagos(x).MontoIngreso * Paridad) / IIf(Pagos(x).Paridadpago = 0, 1, Pagos(x).Paridadpago), ParamG.DecimalesPago)
									Else
										Pagos(x).MonedaPago = Moneda
										Pagos(x).Paridadpago = Paridad
										Pagos(x).MontoPago = Pagos(x).MontoIngreso
									End If
								End If
							Next
						Next
					End If
				End If

				' Card payments follow the same steps as cheques.
				If cajaA.TipoPagoTarjeta <> "" Then
					Documento.PagosT = New Collection

					LC_Salida = DA.LoadDocumentoPrevioPagos(ptipodocto, pNumero, pcorrelativo, cajaA.TipoPagoTarjeta)

					If LC_Salida = ReturnOk Then
						vl_ds = DA.ReturnDS
						n = vl_ds.Tables(0).Rows.Count

						For i = 1 To n
							MltPago = New elvavelDocumentoP
							MltPago.Documento = Me
							MltPago.Paramg = ParamG

							Documento.PagosT.Add(MltPago)
						Next
						DA.Documento = Documento
						DA.CargarColeccionPagosPrevios(vl_ds, Documento.PagosT, cajaA.CondPagoCaja)
						For x = 1 To Documento.PagosT.Count
							For j = 1 To cajaA.CondPagoCaja.Count
								If PagosT(x).CodigoPago = cajaA.CondPagoCaja(j).codigo Then
									If cajaA.CondPagoCaja(j).Moneda <> "" Then
										PagosT(x).MonedaPago = cajaA.CondPagoCaja(j).Moneda
										If ParamG.Setea_MonedaPago(ParamComercial, cajaA.CondPagoCaja(j).Moneda, Me.Fecha, Paridadpago) Then
											PagosT(x).Paridadpago = Paridadpago
										End If
										PagosT(x).MontoPago = FuncGeneral.RoundB((PagosT(x).MontoIngreso * Paridad) / IIf(PagosT(x).Paridadpago = 0, 1, PagosT(x).Paridadpago), ParamG.DecimalesPago)
									Else
										PagosT(x).MonedaPago = Moneda
										PagosT(x).Paridadpago = Paridad
										PagosT(x).MontoPago = PagosT(x).MontoIngreso
									End If
								End If
							Next
						Next
					End If
				End If

				' Cash payments follow the same steps as cheques.
				If cajaA.TipoPagoEfectivo <> "" Then
					Documento.PagosE = New Collection

					LC_Salida = DA.LoadDocumentoPrevioPagos(ptipodocto, pNumero, pcorrelativo, cajaA.TipoPagoEfectivo)

					If LC_Salida = ReturnOk Then
						vl_ds = DA.ReturnDS
						n = vl_ds.Tables(0).Rows.Count

						For i = 1 To n
							MltPago = New elvavelDocumentoP
							MltPago.Documento = Me
							MltPago.Paramg = ParamG

							Documento.PagosE.Add(MltPago)
						Next
						If MltPago IsNot Nothing Then MltPago.Paramg = Documento.ParamG
						DA.Documento = Documento
						DA.CargarColeccionPagosPrevios(vl_ds, Documento.PagosE, cajaA.CondPagoCaja)
						For x = 1 To Documento.PagosE.Count
							For j = 1 To cajaA.CondPagoCaja.Count
								If PagosE(x).CodigoPago = cajaA.CondPagoCaja(j).codigo Then
									If cajaA.CondPagoCaja(j).Moneda <> "" Then
										PagosE(x).MonedaPago = cajaA.CondPagoCaja(j).Moneda
										If ParamG.Setea_MonedaPago(ParamComercial, cajaA.CondPagoCaja(j).Moneda, Me.Fecha, Paridadpago) Then
											PagosE(x).Paridadpago = Paridadpago
										End If
										PagosE(x).MontoPago = FuncGeneral.RoundB((PagosE(x).MontoIngreso * Paridad) / IIf(PagosE(x).Paridadpago = 0, 1, PagosE(x).Paridadpago), ParamG.DecimalesPago)
									Else
										PagosE(x).MonedaPago = Moneda
										PagosE(x).Paridadpago = Paridad
										PagosE(x).MontoPago = PagosE(x).MontoIngreso
									End If
								End If
							Next
						Next
					End If
				End If
			End If

			comas = ""
			' Builds a quoted list of editable formula names with a leading comma, e.g. formulas A
			' and B give ,'A','B'; each name passes through Vb2Sql with 8.
			For Each LF_Formulas In Formulas
				If LF_Formulas.EditableP Or LF_Formulas.PorcentajeEditableP Then
					comas = comas & ",'" & FuncGeneral.Vb2Sql(LF_Formulas.Nombre, 8) & "'"
				End If
			Next
			''Formulas
			If cantidadproductos > 0 And Len(comas) <> 0 Then
				DA.Documento = Documento

				LC_Salida = DA.LoadFormulasPrevio(comas, ptipodocto, pcorrelativo)

				vl_ds = DA.ReturnDS
				cantFormulas = vl_ds.Tables(0).Rows.Count

				''Rescatar los VALOES de las fórmulas actuales
				DA.CargarColeccionFormulasPrevios(vl_ds, Detalleswf, NumProductos)
			End If

			' Totals are recalculated on Me only if lines were added.
			If cantidadproductos > 0 Then
				calc.DBtable = Me
				calc.CalculateAll()
			End If
			' Mid(...,2) drops the first character of the accumulated text before the heading is
			' put in front.
			If Len(MsgProductos) <> 0 Then MsgProductos = "Los siguientes productos fueron excluidos por no pertenecer a la lista de precios :" & vbCrLf & Mid(MsgProductos, 2)
			' The result depends only on whether any line was inserted; the outcome of the header,
			' payment and formula loads does not change it.
			If I_SW Then
				If Len(MsgProductos) <> 0 Then MsgBox(MsgProductos, MsgBoxStyle.Information, NombreAPP)
				Return True

			Else
				MsgBox("No existen líneas con saldo pendiente " & IIf(False, "y stock ", "") & "a agregar" & IIf(Len(MsgProductos) = 0, "", vbCrLf & vbCrLf & MsgProductos), MsgBoxStyle.Information, NombreAPP)
				Return False
			End If

		End Function

#End Region

#End Region
	End Class 'End elvavelDocumento

	''***********************************************************************************************************************************
End Namespace 'End welreLix.elvavelBLPOSCore
