' Looks up price-list and offer data for one product of the current document and writes the
' results into the product's DefProd fields. Both functions open a query on Documento.ConexionGL
' inside the shared Trans, fill a SQL template by replacing $...$ placeholders, and return
' ReturnOk when a row is read, ReturnVac when none matches, or ReturnErr when no reader comes
' back. ObtenerOferta reads and overwrites Prod_LPPrecio, the field ValidaProductosLP fills, so
' for list-based offers ValidaProductosLP has to run first.
Option Compare Text
Imports System.Data.SqlClient
Imports welreLix
Imports System.Math
Imports brimeMex.brimeMex
Imports elvavelCommonDataAccess

Partial Public Class elvavelPOSDA_Documentos

	''' <summary>
	''' Reads the price-list row in effect on the document date for this company, product and list.
	''' The inner TOP 1 ordered by fechavigencia descending keeps only the latest row not after the
	''' document date. A row effective ten days before the document wins over one effective twenty
	''' days before, and a row effective after the document date is excluded.
	''' </summary>
	Public Function ValidaProductosLP(ByVal codProducto As String, ByVal IdListaprecio As Long, _
						   ByRef Producto As brimeMex.brimeMex.IDocumentoD) As Char
		Dim oConsulta As New welreLix.VSQL
		Dim oReader As SqlDataReader
		Dim sSqlGL As String
		Dim sLine As New System.Text.StringBuilder
		Dim Sisql As String
		oConsulta.Open(Documento.ConexionGL, Trans)
		oConsulta.ClearParameter()
		sLine.Remove(0, sLine.Length)
		If Documento.EsSap Then

		Else
			sSqlGL = "SELECT lp.Valor LPPrecio, lp.Moneda LPMoneda, lp.PorcMaxDesc LPMaxDesc, lp.PorcMaxDesc1 LPMaxDesc1, lp.PorcMaxDesc2 LPMaxDesc2,lp.PorcMaxDesc3 LPMaxDesc3,lp.PorcMaxDesc4 LPMaxDesc4,lp.PorcMaxDesc5 LPMaxDesc5, " & _
					"  lp.Intervalo Intervalo, Lp.PorcentajeInt PorIntervalo, " & _
					" Lp.Cantidad CantidadVol, Lp.Tipo TipoVol, Lp.ValorC ValorCVol, Lp.FechaVigencia FechaVigencia " & _
					"   from ( Select Top 1 Valor, Moneda, PorcMaxDesc,PorcMaxDesc1,PorcMaxDesc2,PorcMaxDesc3,PorcMaxDesc4,PorcMaxDesc5, Intervalo, PorcentajeInt, " & _
					" Cantidad, Tipo, ValorC, IdLisPrecio, FechaVigencia FechaVigencia, " & _
					" Empresa, Producto from Listapreciod  Where Empresa = '$EMPRESA$' and Producto = '$Producto$' " & _
					"and IdLisPrecio = $IDLISPRECIO$  And  '$FechaDoc$' >= fechavigencia order by fechavigencia desc ) Lp " & _
					" Where lp.Empresa='$EMPRESA$' and lp.Producto= '$Producto$' and  lp.IdLisPrecio= " & _
					"$IDLISPRECIO$ "
		End If
		' Single quotes are doubled before being embedded. CompareMethod.Text lets "$Empresa$"
		' match the "$EMPRESA$" written in the template, so every occurrence is replaced despite
		' the case difference.
		sSqlGL = Replace(sSqlGL, "$Producto$", Replace(codProducto, "'", "''"), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$Empresa$", Replace(Documento.Empresa, "'", "''"), , , CompareMethod.Text)
		' Date and list id go through FuncGeneral.Vb2Sql so they are formatted for SQL rather than
		' by the local culture.
		sSqlGL = Replace(sSqlGL, "$FechaDoc$", FuncGeneral.Vb2Sql(Documento.Fecha, VariantType.Date), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$IDLISPRECIO$", FuncGeneral.Vb2Sql(IdListaprecio, VariantType.Long), , , CompareMethod.Text)

		sLine.Append(sSqlGL)
		oConsulta.tSql = sLine.ToString

		oReader = oConsulta.ExecuteSql("")
		If Not IsNothing(oReader) Then
			If oReader.Read Then
				' Only the first row is read. Prod_LPId comes from the parameter, not from the
				' query.
				Producto.DefProd.Prod_LPPrecio = FuncGeneral.Sql2Vb(oReader("LPPrecio"), VariantType.Double)

				Producto.DefProd.Prod_LPMoneda = FuncGeneral.Sql2Vb(oReader("LPMoneda"), VariantType.String)
				Producto.DefProd.Prod_LPMaxDesc = FuncGeneral.Sql2Vb(oReader("LPMaxDesc"), VariantType.Double)
				Producto.DefProd.Prod_LPMaxDesc1 = FuncGeneral.Sql2Vb(oReader("LPMaxDesc1"), VariantType.Double)
				Producto.DefProd.Prod_LPMaxDesc2 = FuncGeneral.Sql2Vb(oReader("LPMaxDesc2"), VariantType.Double)
				Producto.DefProd.Prod_LPMaxDesc3 = FuncGeneral.Sql2Vb(oReader("LPMaxDesc3"), VariantType.Double)
				Producto.DefProd.Prod_LPMaxDesc4 = FuncGeneral.Sql2Vb(oReader("LPMaxDesc4"), VariantType.Double)
				Producto.DefProd.Prod_LPMaxDesc5 = FuncGeneral.Sql2Vb(oReader("LPMaxDesc5"), VariantType.Double)
				Producto.DefProd.Prod_LPId = IdListaprecio

				Producto.DefProd.Prod_FechaVigenciaLp = FuncGeneral.Sql2Vb(oReader("FechaVigencia"), VariantType.Date)

				Producto.DefProd.Prod_LpIntervalo = FuncGeneral.Sql2Vb(oReader("Intervalo"), VariantType.Double)

				Producto.DefProd.Prod_LPPorcInt = FuncGeneral.Sql2Vb(oReader("PorIntervalo"), VariantType.Double)
				Producto.DefProd.Prod_LPCantVol = FuncGeneral.Sql2Vb(oReader("CantidadVol"), VariantType.Double)
				Producto.DefProd.Prod_LPTipoVol = FuncGeneral.Sql2Vb(oReader("TipoVol"), VariantType.String)
				Producto.DefProd.Prod_LPValorVol = FuncGeneral.Sql2Vb(oReader("ValorCVol"), VariantType.Double)
				' The reader is closed on both branches before returning so the connection is free
				' for the next query in the transaction.
				oReader.Close()
				Return ReturnOk
			Else
				oReader.Close()
				Return ReturnVac
			End If
		End If

		' Reached only when ExecuteSql returned no reader.
		Return ReturnErr
	End Function

	Public Function ObtenerOferta(ByVal codProducto As String, ByRef Producto As brimeMex.brimeMex.IDocumentoD) As Char
		Dim oConsulta As New welreLix.VSQL
		Dim oReader As SqlDataReader
		Dim sSqlGL As String
		Dim sLine As New System.Text.StringBuilder
		Dim Sisql As String
		Dim Porc, PorcMax, PrecioOfer As Double
		Dim CodLista As String
		oConsulta.Open(Documento.ConexionGL, Trans)
		oConsulta.ClearParameter()
		sLine.Remove(0, sLine.Length)

		If Documento.EsSap Then

		Else
			sSqlGL = "Select PRECIO, Listaprecio, PORCDESCUENTO, PORCENTAJEMAX from productooferta where producto ='$Producto$' and FECHAI <= '$FechaI$' " & _
					 "AND FECHAF >= '$FechaI$' AND convert(datetime,HORAI,108) <= convert(datetime,'$HoraI$',108) AND convert(datetime,HORAF,108) >= convert(datetime,'$HoraI$',108) AND " & _
					 "( todos = 'S' and Ctacte = '' ) and empresa = '$Empresa$' " & IIf(Len(Documento.ListaPrecio) > 0, " and (ListaPrecio = '$ListaP$' or Listaprecio = '') ", "")
			' UNION merges the customer-specific offers with the general ones and drops duplicate
			' rows.
			If Documento.IdCtacte <> "" Then
				sSqlGL = sSqlGL & " Union " & _
						 "Select PRECIO, Listaprecio, PORCDESCUENTO, PORCENTAJEMAX from productooferta where producto ='$ProdUCTO$' and FECHAI <= '$FechaI$' " & _
						 "AND FECHAF >= '$FechaI$' AND convert(datetime,HORAI,108) <= convert(datetime,'$HoraI$',108) AND convert(datetime,HORAF,108) >= convert(datetime,'$HoraI$',108) AND " & _
						 "( todos = 'N' and Ctacte = '$CtaCte$' ) and  empresa = '$Empresa$' " & IIf(Len(Documento.ListaPrecio) > 0, " and (ListaPrecio = '$ListaP$' or Listaprecio = '') ", "")
			End If
		End If
		sSqlGL = Replace(sSqlGL, "$Producto$", Replace(codProducto, "'", "''"), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$Empresa$", Replace(Documento.Empresa, "'", "''"), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$FechaI$", FuncGeneral.Vb2Sql(Documento.Fecha, VariantType.Date), , , CompareMethod.Text)
		' The hour check uses the current time, not the document's. Both sides are converted with
		' style 108 so only the time of day is compared.
		sSqlGL = Replace(sSqlGL, "$HoraI$", FuncGeneral.Vb2Sql(Date.Now.ToShortTimeString, VariantType.String), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$CtaCte$", FuncGeneral.Vb2Sql(Documento.IdCtacte, VariantType.String), , , CompareMethod.Text)
		sSqlGL = Replace(sSqlGL, "$ListaP$", FuncGeneral.Vb2Sql(Documento.ListaPrecio, VariantType.String), , , CompareMethod.Text)
		sLine.Append(sSqlGL)
		oConsulta.tSql = sLine.ToString

		oReader = oConsulta.ExecuteSql("")
		If Not IsNothing(oReader) Then
			' Only the first returned row is used, and the query has no ORDER BY deciding which
			' offer comes first.
			If oReader.Read Then
				Producto.DefProd.Prod_IsOferta = True
				CodLista = FuncGeneral.Sql2Vb(oReader("Listaprecio"), VariantType.String)
				Porc = FuncGeneral.Sql2Vb(oReader("PorcDescuento"), VariantType.Double)
				PorcMax = FuncGeneral.Sql2Vb(oReader("Porcentajemax"), VariantType.Double)
				PrecioOfer = FuncGeneral.Sql2Vb(oReader("PRECIO"), VariantType.Double)
				' An offer tied to a list (code not empty and not "0") changes the list price,
				' after saving the old one in Prod_PrecioListaP. With PRECIO 0 the percentage is
				' added: price 1000 with Porc 10 gives 1000 + 100 = 1100, and Porc -15 gives 850.
				If Len(CodLista) > 0 And CodLista <> "0" Then
					Producto.DefProd.Prod_PrecioListaP = Producto.DefProd.Prod_LPPrecio
					If PrecioOfer = 0 Then
						Producto.DefProd.Prod_LPPrecio = Producto.DefProd.Prod_LPPrecio + FuncGeneral.RoundB(((Porc * Producto.DefProd.Prod_LPPrecio) / 100), 0)
					Else
						Producto.DefProd.Prod_LPPrecio = PrecioOfer
					End If
				Else
					' Offers without a list leave Prod_LPPrecio untouched. They derive
					' Prod_PrecioOferta from Prod_PrecioVenta using the same rule.
					Producto.DefProd.Prod_PrecioListaP = Producto.DefProd.Prod_PrecioVenta
					If PrecioOfer = 0 Then
						Producto.DefProd.Prod_PrecioOferta = Producto.DefProd.Prod_PrecioVenta + FuncGeneral.RoundB(((Producto.DefProd.Prod_PrecioVenta * Porc) / 100), 0)
					Else
						Producto.DefProd.Prod_PrecioOferta = PrecioOfer
					End If
					' The maximum discount becomes the offer's own PorcentajeMax, 0 when the offer
					' has none.
					Producto.DefProd.Prod_LPMaxDesc = IIf(PorcMax <> 0, PorcMax, 0)
				End If
				oReader.Close()
				Return ReturnOk
			Else
				oReader.Close()
				Return ReturnVac
			End If
		End If

		Return ReturnErr
	End Function


End Class
