' Reads the first worksheet of an Excel workbook as a flat list of rows and turns it into
' inventory documents, kept in oCollDocumentos. Column 0 of each row marks its kind. An "E" row
' starts a GenDocumento header, and every "D" row after it becomes a TDocumentoDetalle attached to
' that header. Document factors, account requirements and tax factors come from lookups on the
' shared Inyectadocumentos_DA instance. A running Total of line subtotals is written into the
' header's total fields when the document closes, and the method returns SQL.Results.OK or Err as
' an Integer.
Option Strict Off
Imports DraviFen.AccesoDatos.SQL
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.FuncionesSQL
Imports DraviFen.Comercial
Imports System.Data.Common
Imports System.Data.OleDb

Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class InyectaDocumento_Core

    ''' <summary>
    ''' Builds one document for each header row of the workbook at pArchivo. A failure to open or
    ''' read the sheet is thrown to the caller, while a failure while walking the rows is turned
    ''' into SQL.Results.Err. Detail rows are only valid after a header row.
    ''' </summary>
    Public Function ArmaDocumentoInventario(ByVal pArchivo As String) As Integer
        Dim sqlconexion As String
        Dim ExcelCommand As OleDbCommand
        Dim conn As OleDbConnection
        Dim x As Long = 0
        Dim oXmlSerializar As System.Xml.Serialization.XmlSerializer
        Dim oStrQuery(60) As String
        Dim Res As SQL.Results = Results.OK
        Dim GenDocumento As GenDocumento = Nothing
        Dim TDocumentoDetalle As TDocumentoDetalle = Nothing
        Dim TDocumentoPago As TDocumentoPago = Nothing
        Dim TDocumentoValores As TDocumentoValores = Nothing
        Dim oInyectaDA As InyectaDocumento_DA = Nothing
        Dim pos As Integer = 0
        Dim nsec As Integer = 0
        Dim nlinea As Integer = 0
        Dim ItmDetails As Integer
        Dim Itmpagos As Integer
        Dim pCorrelativo As Integer
        Dim pTipoDocto As String = "NEW"
        Dim pSecuencia As Integer = 0
        Dim iRes As Integer = 0
        ' The collection is replaced on every call, so documents from an earlier import are
        ' dropped. If the row loop fails partway, the collection still holds the documents that
        ' were closed before the failure.
        oCollDocumentos = New Microsoft.VisualBasic.Collection
        Dim sHoja As String = ""

        sHoja = ObtenerNombrePrimeraHoja(pArchivo)

        ' HDR=YES makes the first sheet row supply column names, so dt.Rows(0) is the second sheet
        ' row and every cell below is read by position. IMEX=1 makes the provider read mixed-type
        ' columns as text, which is why cells are compared through ToString and converted with Val
        ' or Vb2Sql.
        sqlconexion = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pArchivo & ";Extended Properties=""Excel 12.0;Xml;HDR=YES;IMEX=1"";"
        conn = New OleDbConnection(sqlconexion)
        ' The sheet name comes from ObtenerNombrePrimeraHoja, and the trailing "$" makes the query
        ' address the whole worksheet.
        ExcelCommand = New OleDbCommand("Select * From [" & sHoja & "$]")
        Dim ds As New DataSet
        Dim da As New OleDbDataAdapter
        Dim dt As New DataTable
        Dim Neto As Double
        Dim bReqCtaCte As Boolean
        Dim bReqCtaCteDto As Boolean
        Dim bValidaCriterioStock As Boolean
        Dim bValidaCriterioFactor As Boolean

        ' Open sits outside any Try, so a missing file or a missing provider raises to the caller
        ' instead of returning Err.
        conn.Open()
        ' If Fill fails, the connection is closed and the exception is rethrown, so the caller
        ' sees the same behaviour as a failed Open. Only the first table of the DataSet is used.
        Try
            ExcelCommand.Connection = conn
            da.SelectCommand = ExcelCommand
            da.Fill(ds)
            dt = ds.Tables(0)
        Catch
            conn.Close()
            Throw
        End Try
        bReqCtaCte = False
        bReqCtaCteDto = False
        bValidaCriterioStock = False
        bValidaCriterioFactor = False
        ' Running sum of the detail subtotals for the current document, kept as text and reset
        ' after each close. Option Strict Off lets it be assigned straight to the numeric header
        ' totals and lets the integer 0 be assigned back to it.
        Dim Total As String = "0"

        Try

            ' A single data-access instance serves every lookup in the loop, whether it is keyed
            ' by document type or by product.
            Inyectadocumentos_DA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

            ' A row that is neither "E" nor "D" only takes part in the closing check at the bottom
            ' of the loop. An empty sheet skips the loop entirely and returns OK with an empty
            ' collection.
            For i As Integer = 0 To dt.Rows.Count - 1

                ' Header columns by position: 1 document type, 2 number, 3 date, 4 currency, 5
                ' warehouse, 6 exchange rate, 8 account id.
                If dt.Rows(i).Item(0).ToString = "E" Then
                    GenDocumento = New GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                    GenDocumento.TipoDocto = dt.Rows(i).Item(1)
                    ' FindCorrelativo runs right after TipoDocto is set and before anything reads
                    ' Correlativo. Both the detail lines and the collection key depend on that
                    ' value.
                    GenDocumento.FindCorrelativo()
                    pTipoDocto = "E"
                    Dim pIdCtaCte As String = ""
                    Dim RequiereCtaCte As Boolean = False
                    Dim pTipoCta As String = ""

                    ' Column 8 is read only when the document type requires an account. Otherwise
                    ' pIdCtaCte and pTipoCta stay empty.
                    RequiereCtaCte = Inyectadocumentos_DA.DoctoRequiereCtaCte(dt.Rows(i).Item(1))
                    If RequiereCtaCte = True Then
                        pTipoCta = Inyectadocumentos_DA.DoctoTipoCtaCte(dt.Rows(i).Item(1))
                        pIdCtaCte = dt.Rows(i).Item(8)
                    End If

                    With GenDocumento
                        .Empresa = gEmpresa
                        .CtaCte = ""
                        .Numero = dt.Rows(i).Item(2)
                        .Fecha = Vb2Sql(dt.Rows(i).Item(3), 7)
                        ' The account type picks the field that receives the id. For example,
                        ' "CLIENTE" puts the id in Cliente and leaves Proveedor empty. Any other
                        ' type leaves both empty, while TipoCtaCte and IdCtaCte below still keep
                        ' the values.
                        .Proveedor = IIf(pTipoCta = "PROVEEDOR", pIdCtaCte, "")
                        .Cliente = IIf(pTipoCta = "CLIENTE", pIdCtaCte, "")
                        .Bodega = dt.Rows(i).Item(5)
                        .Bodega2 = ""
                        .Local = ""
                        .Comprador = ""
                        .Vendedor = ""
                        .CentroCosto = ""
                        .FechaVcto = "01/01/1900"
                        .ListaPrecio = ""
                        .Analisis = ""
                        .zona = ""
                        .TipoCta = ""
                        .Moneda = dt.Rows(i).Item(4)
                        .Paridad = dt.Rows(i).Item(6)
                        .RefTipodocto = ""
                        .RefCorrelativo = 0
                        .ReferenciaExterna = ""
                        .Neto = 0
                        .Subtotal = 0
                        .Total = 0
                        .NetoIngreso = 0
                        .SubTotalIngreso = 0
                        .TotalIngreso = 0
                        .Centraliza = ""
                        .Valoriza = ""
                        .costeo = ""
                        .Aprobacion = "S"
                        .TipoComprobante = ""
                        .NroComprobante = 0
                        .FechaComprobante = CType("01-01-1900", Date)
                        ' Derived from the Fecha value assigned above, so this line has to stay
                        ' after that assignment. The "yyyyMM" pattern gives the four-digit year
                        ' followed by the two-digit month.
                        .PeriodoLibro = Format(.Fecha, "yyyyMM")

                        ' Both amount factors are looked up by the document type in column 1 of
                        ' the header row.
                        .FactorMonto = Inyectadocumentos_DA.FactorMonto(dt.Rows(i).Item(1))
                        .FactorMontoProyectado = Inyectadocumentos_DA.FactorMontoProyectado(dt.Rows(i).Item(1))

                        .TipoCtaCte = pTipoCta
                        .IdCtaCte = pIdCtaCte
                        .Glosa = ""
                        .Comentario1 = ""
                        .Comentario2 = ""
                        .Comentario3 = ""
                        .Comentario4 = ""
                        .Estado = ""
                        .FechaEstado = "01/01/1900"
                        .NroMensaje = 0
                        .Vigencia = "S"
                        .Emitido = "N"
                        .PorcentajeAsignado = 0
                        .Adjuntos = "N"
                        .direccion = ""
                        .Ciudad = ""
                        .comuna = ""
                        .EstadoDir = ""
                        .Pais = ""
                        .Contacto = ""
                        .FechaModif = Vb2Sql(Now.Date, 7)
                        .FechaUModif = Vb2Sql(Now.Date, 7)
                        .UsuarioModif = gUsuario
                        .ComisionCantidad = 0
                        .comisionLPrecio = 0
                        .ComisionMonto = 0
                        .Hora = "00:00:00"
                        .Caja = ""
                        .Pago = 0
                        .Donacion = 0
                        .IdApertura = 0
                        .DrCondPago = 0
                        .PorcDr1 = 0
                        .PorcDr2 = 0
                        .PorcDr3 = 0
                        .PorcDr4 = 0
                        .Multipagina = ""
                        .NetoBimoneda = 0
                        .SubtotalBimoneda = 0
                        .TotalBimoneda = 0
                        .ParidadBimoneda = 0
                        .ParidadAdic = 0
                        .TextValue(GenDocumento.Cols.AnalisisE1) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE2) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE3) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE4) = ""

                        .UsuarioAprueba = ""
                        .TextValue(GenDocumento.Cols.AnalisisE5) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE6) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE7) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE8) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE9) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE10) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE11) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE12) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE13) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE14) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE15) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE16) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE17) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE18) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE19) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE20) = ""

                        .IdFolioSucursal = ""
                        .SUPER_DR = ""
                        .usuariocierre = ""
                        .FechaCierre = "01/01/1900"

                        .TextValue(GenDocumento.Cols.AnalisisE21) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE22) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE23) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE24) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE25) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE26) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE27) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE28) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE29) = ""
                        .TextValue(GenDocumento.Cols.AnalisisE30) = ""
                        .FechaAprueba = "01/01/1900"

                    End With
                End If

                ' A "D" row needs an earlier "E" row. Without one, GenDocumento is Nothing, the
                ' first access to it throws, and the outer Catch returns Err.
                If dt.Rows(i).Item(0).ToString = "D" Then
                    TDocumentoDetalle = New TDocumentoDetalle(gEmpresa, gStrConexion, gTimeOut)
                    pTipoDocto = "D"
                    ' This counter numbers detail rows across the whole sheet and is not reset
                    ' when a new header starts. For example, if the first document has three
                    ' lines, the next document's first line gets 4. The same number is used for
                    ' both Secuencia and Linea.
                    pSecuencia += 1

                    With TDocumentoDetalle
                        Dim Builder As New System.Text.StringBuilder(20, 20)

                        .TipoDocto = GenDocumento.TipoDocto
                        .Correlativo = GenDocumento.Correlativo
                        .Secuencia = pSecuencia
                        .Linea = pSecuencia
                        .Producto = dt.Rows(i).Item(1)
                        ' Detail columns by position: 1 product, 2 unit, 3 expiry date, 4 comment,
                        ' 6 quantity, 7 price, 8 location, 9 lot, 10 serial, 11 unit factor.
                        .Cantidad = Vb2Sql(dt.Rows(i).Item(6), 5)
                        .Precio = Vb2Sql(dt.Rows(i).Item(7), 5)
                        .PorcentajeDr = 0
                        ' Val reads the leading number of each value's text, using a period as the
                        ' decimal separator. For example, a price of 2.5 and a quantity of 4 give
                        ' a subtotal of 10.
                        .SubTotal = Vb2Sql(Val(.Precio) * Val(.Cantidad), 5)
                        .Impuesto = 0
                        ' With Impuesto and every discount set to zero, the Neto, Total and all
                        ' the Ingreso amounts equal SubTotal. Costo, PrecioAjustado, PrecioIngreso
                        ' and CUP all equal the price.
                        .Neto = .SubTotal
                        .DRGlobal = 0
                        .Costo = .Precio
                        .Total = .SubTotal
                        .PrecioAjustado = .Precio
                        .UnidadIngreso = dt.Rows(i).Item(2)
                        ' The raw cell is assigned here, whereas Cantidad above went through
                        ' Vb2Sql.
                        .CantidadIngreso = dt.Rows(i).Item(6)
                        .PrecioIngreso = .Precio
                        .SubTotalIngreso = .SubTotal
                        .ImpuestoIngreso = 0
                        .NetoIngreso = .Neto
                        .DRGlobalIngreso = 0
                        .TotalIngreso = .Total
                        .Serie = dt.Rows(i).Item(10).ToString
                        .Lote = dt.Rows(i).Item(9).ToString
                        ' A blank expiry cell becomes "01/01/1900". Otherwise the cell value is
                        ' used unchanged.
                        .FechaVcto = IIf(dt.Rows(i).Item(3).ToString = "", "01/01/1900", dt.Rows(i).Item(3))
                        .TipoDoctoOrigen = ""
                        .CorrelativoOrigen = 0
                        .SecuenciaOrigen = 0
                        .Bodega = GenDocumento.Bodega
                        .CentroCosto = ""
                        .Proceso = ""
                        ' The inventory factors come from the header's document type, not from a
                        ' detail column, so every line of a document shares them.
                        .FactorInventario = Inyectadocumentos_DA.FactorInventario(GenDocumento.TipoDocto)
                        .FactorInvProyectado = Inyectadocumentos_DA.FactorInventarioProyectado(GenDocumento.TipoDocto)
                        ' Both the delivery date and the line date copy the header's Fecha.
                        .FechaEntrega = GenDocumento.Fecha
                        .CantidadAsignada = 0
                        .Fecha = .FechaEntrega
                        .Nivel = 0
                        .SecciaProceso = 0
                        .Comentario = dt.Rows(i).Item(4).ToString
                        .Vigente = "S"
                        .FechaModif = Vb2Sql(Now.Date, 7)
                        .AUX_VALOR1 = ""
                        .AUX_VALOR2 = ""
                        .AUX_VALOR3 = ""
                        .AUX_VALOR4 = ""
                        .AUX_VALOR5 = ""
                        .AUX_VALOR6 = ""
                        .AUX_VALOR7 = ""
                        .AUX_VALOR8 = ""
                        .AUX_VALOR9 = ""
                        .AUX_VALOR10 = ""
                        .AUX_VALOR11 = ""
                        .AUX_VALOR12 = ""
                        .AUX_VALOR13 = ""
                        .AUX_VALOR14 = ""
                        .AUX_VALOR15 = ""
                        .AUX_VALOR16 = ""
                        .AUX_VALOR17 = ""
                        .AUX_VALOR18 = ""
                        .AUX_VALOR19 = ""
                        .AUX_VALOR20 = ""

                        .VALOR1 = ""
                        .VALOR2 = ""
                        .VALOR3 = ""
                        .VALOR4 = ""
                        .VALOR5 = ""
                        .VALOR6 = ""
                        .VALOR7 = ""
                        .VALOR8 = ""
                        .VALOR9 = ""
                        .VALOR10 = ""
                        .VALOR11 = ""
                        .VALOR12 = ""
                        .VALOR13 = ""
                        .VALOR14 = ""
                        .VALOR15 = ""
                        .VALOR16 = ""
                        .VALOR17 = ""
                        .VALOR18 = ""
                        .VALOR19 = ""
                        .VALOR20 = ""

                        .CUP = Vb2Sql(.Costo, 5)
                        ' A blank location cell becomes "PRINCIPAL".
                        .Ubicacion = IIf(dt.Rows(i).Item(8).ToString = "", "PRINCIPAL", dt.Rows(i).Item(8).ToString)
                        .Ubicacion2 = ""
                        .Cuenta = ""
                        .RFGrupo1 = ""
                        .RFGrupo2 = ""
                        .RFGrupo3 = ""
                        .Estado_Prod = ""
                        .Placa = ""
                        .Transportista = ""
                        .TipoPallet = ""
                        .TipoCaja = ""
                        'FactorImpto
                        .FactorImpto = Inyectadocumentos_DA.FactorImpto(dt.Rows(i).Item(1))
                        .SeriePrint = ""
                        .PrecioBimoneda = 0
                        .SubTotalBimoneda = 0
                        .ImpuestoBimoneda = 0
                        .NetoBimoneda = 0
                        .DrGlobalBimoneda = 0
                        .TotalBimoneda = 0
                        .PrecioListaP = 0
                        .Analisis1 = ""
                        .Analisis2 = ""
                        .Analisis3 = ""
                        .Analisis4 = ""
                        .Analisis5 = ""
                        .Analisis6 = ""
                        .Analisis7 = ""
                        .Analisis8 = ""
                        .Analisis9 = ""
                        .Analisis10 = ""
                        .Analisis11 = ""
                        .Analisis12 = ""
                        .Analisis13 = ""
                        .Analisis14 = ""
                        .Analisis15 = ""
                        .Analisis16 = ""
                        .Analisis17 = ""
                        .Analisis18 = ""
                        .Analisis19 = ""
                        .Analisis20 = ""
                        ' A blank column 11 becomes 0 before Vb2Sql converts it.
                        .UniMedDynamic = Vb2Sql(IIf(dt.Rows(i).Item(11).ToString = "", 0, dt.Rows(i).Item(11)), 5)
                        .ProdAlias = ""
                        .FechaVigenciaLP = "01/01/1900"
                        .LoteDestino = ""
                        .SerieDestino = ""
                        .DoctoOrigenVal = "N"
                        .DRGlobal1 = 0
                        .DRGlobal2 = 0
                        .DRGlobal3 = 0
                        .DRGlobal4 = 0
                        .DRGlobal5 = 0
                        .DRGlobal1Ingreso = 0
                        .DRGlobal2Ingreso = 0
                        .DRGlobal3Ingreso = 0
                        .DRGlobal4Ingreso = 0
                        .DRGlobal5Ingreso = 0
                        .DRGlobal1Bimoneda = 0
                        .DRGlobal2Bimoneda = 0
                        .DRGlobal3Bimoneda = 0
                        .DRGlobal4Bimoneda = 0
                        .DRGlobal5Bimoneda = 0
                        .PorcentajeDr2 = 0
                        .PorcentajeDr3 = 0
                        .PorcentajeDr4 = 0
                        .PorcentajeDr5 = 0
                        .ValPorcentajeDr1 = 0
                        .ValPorcentajeDr2 = 0
                        .ValPorcentajeDr3 = 0
                        .ValPorcentajeDr4 = 0
                        .ValPorcentajeDr5 = 0
                        .ValPorcentajeDr1Ingreso = 0
                        .ValPorcentajeDr2Ingreso = 0
                        .ValPorcentajeDr3Ingreso = 0
                        .ValPorcentajeDr4Ingreso = 0
                        .ValPorcentajeDr5Ingreso = 0
                        .ValPorcentajeDr1Bimoneda = 0
                        .ValPorcentajeDr2Bimoneda = 0
                        .ValPorcentajeDr3Bimoneda = 0
                        .ValPorcentajeDr4Bimoneda = 0
                        .CostoBimoneda = 0
                        .MontoAsignado = 0
                        .Analisis21 = ""
                        .Analisis22 = ""
                        .Analisis23 = ""
                        .Analisis24 = ""
                        .Analisis25 = ""
                        .Analisis26 = ""
                        .Analisis27 = ""
                        .Analisis28 = ""
                        .Analisis29 = ""
                        .Analisis30 = ""
                        .Receta = ""
                        .CuotaContrato = 0
                        .SecuenciaKit = 0
                        .idDoctoDet = 0
                        .idDocto = 0
                        .MontoAsignadoIngreso = 0
                        .OrigenIngreso = "PRODUCTO"
                        ' The origin of the line is recorded as a product, and the origin code is
                        ' the product code from column 1.
                        .OrigenCodigo = .Producto

                    End With
                    ' The line is attached to the current header before the closing check runs, so
                    ' a detail on the last row is still included in that document.
                    GenDocumento.DetailsAdd(TDocumentoDetalle)
                    ' The subtotal is added to the running text total. For example, subtotals of
                    ' 10 and 7.5 leave Total at 17.5 when the document closes.
                    Total = Vb2Sql(Val(Total) + Val(TDocumentoDetalle.SubTotal), 5)
                End If

                ' A document is closed when this row is the last one or the next row starts a new
                ' header. All six total fields get the running Total, and the document is added to
                ' oCollDocumentos under the key TipoDocto plus Correlativo. Any exception here,
                ' such as a repeated key, is passed on, so the import ends with Err instead of
                ' leaving that document out. A blank next row is read as "", not compared as DBNull.
                Try
                    If i = dt.Rows.Count - 1 Then
                        GenDocumento.Neto = Total
                        GenDocumento.Subtotal = Total
                        GenDocumento.Total = Total
                        GenDocumento.NetoIngreso = Total
                        GenDocumento.SubTotalIngreso = Total
                        GenDocumento.TotalIngreso = Total
                        oCollDocumentos.Add(GenDocumento, GenDocumento.TipoDocto + GenDocumento.Correlativo)
                        Total = 0
                    ElseIf dt.Rows(i + 1).Item(0).ToString = "E" And Not GenDocumento Is Nothing Then
                        GenDocumento.Neto = Total
                        GenDocumento.Subtotal = Total
                        GenDocumento.Total = Total
                        GenDocumento.NetoIngreso = Total
                        GenDocumento.SubTotalIngreso = Total
                        GenDocumento.TotalIngreso = Total
                        oCollDocumentos.Add(GenDocumento, GenDocumento.TipoDocto + GenDocumento.Correlativo)
                        ' Assigning 0 turns Total back into "0", so the next document's sum starts
                        ' from zero.
                        Total = 0
                    End If
                Catch ex As Exception
                    Throw
                End Try

            Next

            ' This point is reached only after every row has been processed without an exception.
            conn.Close()
            Res = SQL.Results.OK

        Catch ex As Exception
            ' Any failure in the loop closes the connection and discards the exception, leaving
            ' only Err as the result. oCollDocumentos keeps whatever documents were added before
            ' the failure.
            conn.Close()
            Res = SQL.Results.Err
        End Try

        ' The SQL.Results value is converted to the Integer return type.
        Return Res

    End Function

End Class
