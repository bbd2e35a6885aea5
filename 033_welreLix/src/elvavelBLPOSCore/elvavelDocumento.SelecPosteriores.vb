' Builds a destination document from one or more selected source documents, and provides helpers
' for price-list lookup, tax price lists and the product line collection.
' LeerDocumentosSelecPosteriores drives an elvavelPOSDA_Documentos object. Each load call leaves
' its rows in ReturnDS, the method creates one empty detail object per row, and a matching Cargar
' call fills them. Both paths then replace each linked line's origin balance with the figure from
' Get_SaldosOrigen, load formulas and hand the document to calc. LPrecio_Find feeds ImptosLP_Set,
' which keeps ParamG.Tab_ImptosLP in step with the tax price lists valid at the document date.
' Option Compare Text makes every String comparison here case-insensitive.
Option Compare Text

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento
    Implements brimeMex.brimeMex.IVigencia

    Private d As String

    ''' <summary>
    ''' Returns ReturnOk, ReturnVac or ReturnErr. With AgrupaDocto False or exactly one selected
    ''' row, the single-source path runs, and it also carries over blobs, previous virtual-kit lines
    ''' and pending payments. Otherwise the grouped path loads only products and formulas. RFecha
    ''' forces a tax reload for the document date even when FechaDS is False. IsPrecioDP is passed
    ''' through unchanged to the product fill.
    ''' </summary>
    Public Function LeerDocumentosSelecPosteriores(ByVal Documento As elvavelDocumento, ByVal DTSelec As DataTable, ByVal AgrupaDocto As Boolean, Optional ByVal RFecha As Boolean = True, Optional IsPrecioDP As Boolean = False) As Char
        Dim col As Collection
        Dim cantLin As Integer
        Dim dbdoc As New zennoTec.elvavelPOSDA_Documentos
        Dim pKVirtual As Boolean = False
        Dim ds As DataSet
        Dim det As elvavelDocumentoD
        Dim dborigencliente As elvavelDocumentoP
        Dim DetailOrigen As elvavelDocumentoD
        Dim j As Integer
        Dim Lineas_Origen As Double
        Dim ReturnInt As Char
        Dim ind_kit As Integer
        Dim name As String
        Dim objsaldo As Object
        Dim i As Integer

        If Not AgrupaDocto Or DTSelec.Rows.Count = 1 Then

            dbdoc.Documento = Documento
            dbdoc.curTipoDocto = Me.CurTipoDocto

            ' The first column of the first selected row names the source document type, and that
            ' type's doctopropio flag is passed to the header load as pKVirtual.
            name = DTSelec.Rows(0).Item(0)
            pKVirtual = Me.DbTipoDocto.DBTipoDoctos(name).doctopropio

            ' Only ReturnErr and ReturnVac stop here; any other result falls through to the
            ' product load.
            ReturnInt = dbdoc.LoadDocumento2SelecPendientes(DTSelec, pKVirtual, Documento.FechaSel, Documento.FechaDS)
            Select Case ReturnInt
                ' Dentro del CASE ReturnInt
                Case ReturnErr
                    MsgBox("Error al obtener los datos del documento", MsgBoxStyle.Critical, "Personal")
                    Return ReturnErr

                Case ReturnVac
                    MsgBox("No se puede generar documento siguiente, probablemente el documento no está vigente o está pendiente de aprobación", MsgBoxStyle.Information, "")
                    Return ReturnVac

            End Select

            ' Taxes are reread for the document date and copied into ParamG, so the lines are
            ' calculated with the rates valid on that date.
            If Documento.FechaDS Or RFecha Then
                ParamComercial.LeerImpuestos(ParamComercial, ParamG.CollVigencia, Documento.Fecha)
                ParamG.Impuestos = ParamComercial.Impuestos
            End If

            Documento.Productos = New Collection
            dbdoc.Documento = Documento
            dbdoc.curTipoDocto = Me.CurTipoDocto
            ' Lineas_Origen is the line count of the source documents, kept to compare with how
            ' many lines the filtered product load returns.
            Lineas_Origen = dbdoc.BuscaCantLineaDoctoOrigen(DTSelec)
            ' Count_Pre is reset here and later counts the lines linked to a source line.
            Count_Pre = 0: Count_Post = 0

            Documento.Productos = New Collection
            dbdoc.Documento = Documento
            dbdoc.curTipoDocto = Me.CurTipoDocto
            ReturnInt = dbdoc.LoadProductosSelecPendientes(DTSelec, Documento.curTipoDocto.ListaPrecio, Documento.TipoDocto)
            Select Case ReturnInt
                Case ReturnOk
                    ds = dbdoc.ReturnDS
                    cantLin = ds.Tables(0).Rows.Count
                    ' Example: 5 source lines and 3 loaded rows tell the user that 2 items will
                    ' not be carried over; the load itself goes on.
                    If Lineas_Origen > cantLin Then
                        MsgBox("" & Trim(Lineas_Origen - cantLin) & " item(s) de producto(s) no se insertarán el el documento, posiblemente sean de tipo de producto no soportado por el documento o ya estén saldados. ", MsgBoxStyle.Information, "")
                    End If
                    ' One empty detail per returned row is created first, so
                    ' CargarColeccionProductosSelecPendientes has a detail for each row of ds to
                    ' fill.
                    For i = 1 To cantLin
                        Me.AgregarNuevaLinea(i, Documento, ParamG, calc)
                    Next
                    dbdoc.ParamGeneral = Me.ParamG
                    dbdoc.Documento = Documento
                    dbdoc.curTipoDocto = CurTipoDocto
                    dbdoc.CargarColeccionProductosSelecPendientes(ds, False, False, IsPrecioDP)
                    ' Blobs are read per line, keyed by the line's origin type, correlative,
                    ' product and origin line; PostReadProductos then runs on the completed line.
                    For i = 1 To Me.Productos.Count
                        dbdoc.LoadBlobsProductos(Me.Productos(i), Me.Productos(i).tipodoctoorigen, Me.Productos(i).correlativoorigen, Me.Productos(i).producto, Me.Productos(i).lineaorigen)
                        Me.Productos(i).PostReadProductos()
                    Next
                ' Any result other than ReturnOk, including an error, is reported as no supported
                ' product and returns ReturnVac.
                Case Else
                    MsgBox(" No existe ningún tipo de producto dentro del documento(s) de origen, soportado por el documento destino. ", MsgBoxStyle.Information, "")
                    Return ReturnVac
            End Select

            ' Previous virtual-kit lines for all products of this document go into one new
            ' DBDetailsKitPrec collection.
            Documento.DBDetailsKitPrec = New Collection
            For i = 1 To Me.Productos.Count
                ' Only products flagged Prod_KVirtual get previous kit lines, and only when the
                ' destination type allows virtual kits.
                If CurTipoDocto.KVirtual And Me.Productos(i).defprod.Prod_KVirtual Then
                    ReturnInt = dbdoc.LoadPreviosKV(Me.Productos(i).producto, Me.Productos(i).SecuenciaOrigen, Me.Productos(i).tipodoctoorigen, Me.Productos(i).correlativoorigen, Me.Productos(i).ConservaValores)
                    If ReturnInt = ReturnOk Then
                        ds = dbdoc.ReturnDS
                        cantLin = ds.Tables(0).Rows.Count
                        ' ind_kit is the position of the first detail added for this product.
                        ' Example: with 4 details already present and 3 rows, details 5 to 7 are
                        ' created and CargarColeccionPreviosKV fills from position 5.
                        ind_kit = Documento.DBDetailsKitPrec.Count + 1
                        For j = 1 To cantLin
                            det = New elvavelDocumentoD
                            det.Documento = Me
                            det.ParamGeneral = Me.ParamG
                            det.calc = Me.calc
                            Documento.DBDetailsKitPrec.Add(det)
                        Next
                        dbdoc.Documento = Documento
                        dbdoc.CargarColeccionPreviosKV(ind_kit, ds, Me.Productos(i).ConservaValores, Me.Productos(i).SecuenciaOrigen)
                    End If
                End If
            Next

            ' col is read only after this call, through keys of the form
            ' type/correlative/sequence, e.g. "A/120/3".
            Get_SaldosOrigen(Me, col, True)

            For Each DetailOrigen In Me.Productos
                With DetailOrigen
                    ' Lines with CorrelativoOrigen 0 have no source line and keep their balances.
                    ' For a linked line, the old SaldoOrigen is saved in SaldoOrigenReal before it
                    ' is replaced by the first element of the balance entry, and Count_Pre counts
                    ' the line.
                    If Not .CorrelativoOrigen = 0 Then
                        objsaldo = col(.TipodoctoOrigen + "/" + _
                        CStr(.CorrelativoOrigen) + "/" + CStr(.SecuenciaOrigen))
                        DetailOrigen.SaldoOrigenReal = DetailOrigen.SaldoOrigen
                        DetailOrigen.SaldoOrigen = objsaldo(1)
                        Count_Pre += 1
                    End If
                End With
            Next DetailOrigen
            ' Under Option Compare Text, a Tipopago of "n" also skips payments. Pending payments
            ' are created empty, one per row, and then filled by CargarColeccionPagosPendientes.
            If Not Me.CurTipoDocto.Tipopago = "N" Then
                Documento.Pagos = New Collection
                ReturnInt = dbdoc.LoadPagosPendientes(DTSelec)
                If ReturnInt = ReturnOk Then
                    ds = dbdoc.ReturnDS
                    cantLin = ds.Tables(0).Rows.Count
                    For i = 1 To cantLin
                        dborigencliente = New elvavelDocumentoP
                        dborigencliente.Documento = Me
                        dborigencliente.Paramg = ParamG
                        Documento.Pagos.Add(dborigencliente)
                    Next
                    dbdoc.Documento = Documento
                    dbdoc.CargarColeccionPagosPendientes(ds, Documento.Pagos)
                End If
            End If

            ' Para CE 
            ReturnInt = dbdoc.LoadFormulasPendientes(DTSelec)
            If ReturnInt = ReturnOk Then
                ds = dbdoc.ReturnDS
                cantLin = ds.Tables(0).Rows.Count
                ' The formulas already on the document get the money decimals and format before
                ' CargarColeccionFormulas loads the rows from ds.
                For i = 1 To Documento.Formulas.Count
                    Documento.Formulas(i).decMB = ParamG.DecimalesMoneda
                    Documento.Formulas(i).formatdecmb = ParamG.FormatDecMoneda
                Next
                dbdoc.Documento = Documento
                dbdoc.CargarColeccionFormulas(ds, Documento.Formulas)
            End If

            ' Para calc 
            calc.documento = Documento
            ' calc receives the document, parameters, money decimals and base currency before any
            ' totals are computed.
            calc.DBtable = Documento
            calc.ParamGeneral = ParamG
            calc.decMB = ParamG.DecimalesMoneda
            calc.MonedaBase = ParamG.MonedaBase
            dbdoc.Documento = Documento
            ' On this path totals are recomputed only for a document that is not new; the grouped
            ' path always recomputes.
            If Not Documento.BNuevo Then
                calc.CalculateAll()
            End If

        Else
            ' A group takes the selected date, as a single source does in LoadDocumento2SelecPendientes.
            Documento.Fecha = Documento.FechaSel
            Documento.FechaVcto = Documento.FechaSel
            ' PeriodoLibro is the year times 100 plus the month, so it reads as a six-digit
            ' number: the year followed by a two-digit month.
            Documento.PeriodoLibro = Year(Documento.Fecha) * 100 + Month(Documento.Fecha)
            If Documento.FechaDS Or RFecha Then
                ParamComercial.LeerImpuestos(ParamComercial, ParamG.CollVigencia, Documento.Fecha)
                ParamG.Impuestos = ParamComercial.Impuestos
            End If

            dbdoc.Documento = Documento
            Count_Pre = 0 : Count_Post = 0
            Documento.Productos = New Collection
            dbdoc.Curtipodocto = CurTipoDocto
            ReturnInt = dbdoc.LoadProductosSelecPendientes(DTSelec, Documento.curTipoDocto.ListaPrecio, Documento.TipoDocto)
            ' Grouped lines get no blob load and no previous virtual-kit lines, unlike the
            ' single-source path.
            If ReturnInt = ReturnOk Then
                ds = dbdoc.ReturnDS
                cantLin = ds.Tables(0).Rows.Count
                For i = 1 To cantLin
                    Me.AgregarNuevaLinea(i, Documento, ParamG, calc)
                Next
                dbdoc.Documento = Documento
                dbdoc.Curtipodocto = CurTipoDocto

                dbdoc.CargarColeccionProductosSelecPendientes(ds, False, False, IsPrecioDP)
                For i = 1 To Me.Productos.Count
                    Me.Productos(i).PostReadProductos()
                Next
            End If
            ' An empty result or an error stops the grouped path.
            If ReturnInt = ReturnVac Then
                MsgBox(" No existe ningún tipo de producto dentro del documento(s) de origen, soportado por el documento destino. ", MsgBoxStyle.Information, "")
                Return ReturnVac
            ElseIf ReturnInt <> ReturnOk Then
                MsgBox("Error al obtener los datos del documento", MsgBoxStyle.Critical, "Personal")
                Return ReturnErr
            End If

            ' Same balance replacement as the single-source path: each linked line keeps its old
            ' value in SaldoOrigenReal.
            Get_SaldosOrigen(Me, col, True)

            For Each DetailOrigen In Me.Productos
                With DetailOrigen
                    If Not .CorrelativoOrigen = 0 Then
                        objsaldo = col(.TipodoctoOrigen + "/" + _
                        CStr(.CorrelativoOrigen) + "/" + CStr(.SecuenciaOrigen))
                        DetailOrigen.SaldoOrigenReal = DetailOrigen.SaldoOrigen
                        DetailOrigen.SaldoOrigen = objsaldo(1)
                        Count_Pre += 1
                    End If
                End With
            Next DetailOrigen

            ' Formulas come from LoadFormulas without the selection, not from
            ' LoadFormulasPendientes, and no pending payments are loaded on this path.
            ReturnInt = dbdoc.LoadFormulas()
            If ReturnInt = ReturnOk Then
                ds = dbdoc.ReturnDS
                cantLin = ds.Tables(0).Rows.Count
                For i = 1 To Documento.Formulas.Count
                    Documento.Formulas(i).decMB = ParamG.DecimalesMoneda
                    Documento.Formulas(i).formatdecmb = ParamG.FormatDecMoneda
                Next
                dbdoc.Documento = Documento
                dbdoc.CargarColeccionFormulas(ds, Documento.Formulas)
            End If
            calc.documento = Documento
            calc.DBtable = Documento
            calc.ParamGeneral = ParamG
            calc.decMB = ParamG.DecimalesMoneda
            calc.MonedaBase = ParamG.MonedaBase
            calc.CalculateAll()

        End If
        ' Every earlier exit returns ReturnErr or ReturnVac.
        Return ReturnOk
    End Function

    ''' <summary>
    ''' Always returns True, whatever ppcaja holds.
    ''' </summary>
    Private Function Set_CajaT(ByVal ppcaja As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only the tipo "Referencia" builds a list; any other value returns Nothing. Entry 0 of the
    ''' array is left empty, and entries from 1 on hold the type codes whose Clase matches the
    ''' current type's Referencia, so 2 matches give upper bound 2. An empty Referencia gives a
    ''' one-element array holding Nothing.
    ''' </summary>
    Public Function ListValue(ByVal tipo As String)
        Dim lista As Object
        Dim indice As Integer, count As Integer
        Select Case tipo
            Case "Referencia"
                If Me.CurTipoDocto.Referencia = "" Then
                    ReDim lista(0)
                Else
                    ' The array is sized for the case where every type matches, then cut back to
                    ' count; with no matches the result has upper bound 0.
                    ReDim lista(DbTipoDocto.DBTipoDoctos.Count)
                    count = 0
                    For indice = 1 To DbTipoDocto.DBTipoDoctos.Count
                        If Me.CurTipoDocto.Referencia = DbTipoDocto.DBTipoDoctos(indice).Clase Then
                            count += 1
                            lista(count) = DbTipoDocto.DBTipoDoctos(indice).Tipodocto
                        End If
                    Next
                    ReDim Preserve lista(count)
                End If

        End Select
        Return lista
    End Function

    ''' <summary>
    ''' Loads the tax price-list rows for this document. When any exist, CargarColeccionImpuestosLP
    ''' updates ParamG.Tab_ImptosLP and ParamG.Impuestos. Exceptions are caught and dropped, so
    ''' callers get no sign of a failed load.
    ''' </summary>
    Public Sub LeerImpuestosLP()
        Dim dbdoc As New zennoTec.elvavelPOSDA_Documentos
        Dim ds As DataSet

        Try

            dbdoc.Documento = Me 'Asigna AutoDocumento
            dbdoc.loadImpuestosLP()

            ds = dbdoc.ReturnDS
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    dbdoc.CargarColeccionImpuestosLP(ds, ParamG.Tab_ImptosLP, ParamG.Impuestos)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one tax slot changed price list, and returns False at once when
    ''' the document type has ImptosLP off. Of slots 1 to 20, only those already holding a nonzero
    ''' ID are refreshed. Each looks up a list named "IMPUESTO." plus the tax name, valid at
    ''' Me.Fecha. A failed lookup stores -1, which is nonzero, so that slot is checked again on the
    ''' next call.
    ''' </summary>
    Private Function ImptosLP_Set() As Boolean
        Dim i As Integer
        Dim IDListaPrecio As Long
        Dim ImptoModificado As Boolean

        If Not CurTipoDocto.ImptosLP Then Exit Function

        For i = 1 To 20
            If ParamG.Tab_ImptosLP(i) <> 0L Then
                If Not Me.LPrecio_Find(Me.Fecha, "IMPUESTO." & ParamG.Impuestos(i).nombre, IDListaPrecio) Then IDListaPrecio = -1
                If ParamG.Tab_ImptosLP(i) <> IDListaPrecio Then
                    ParamG.Tab_ImptosLP(i) = IDListaPrecio
                    ImptoModificado = True
                End If

            End If
        Next

        ImptosLP_Set = ImptoModificado
    End Function

    ''' <summary>
    ''' Resets both ByRef outputs, then returns True with the ID and net-price flag of a matching
    ''' list; an empty name returns False. When cajaA is set, its valid lists are scanned, and the
    ''' first entry whose name matches and whose start and end dates contain pFecha wins. Without
    ''' cajaA, only the document's own list is considered, checked with ValidaVigenciaLisPrecio.
    ''' </summary>
    Public Function LPrecio_Find(ByVal pFecha As Date, ByVal pLisPrecio As String, _
                       Optional ByRef pIdLisPrecio As Long = 0, _
                       Optional ByRef pIsLisPrecioNeto As Boolean = False) As Boolean

        pIdLisPrecio = 0
        pIsLisPrecioNeto = False

        If pLisPrecio = "" Then
        Else
            If Not IsNothing(cajaA) Then
                Dim vli As Object
                Dim i As Integer
                Dim vliPrevio As Object = Nothing

                For i = 1 To cajaA.ListaPrecioCajaVigente.Count
                    vli = cajaA.ListaPrecioCajaVigente(i)
                    If (vli.LisPrecio = pLisPrecio) Then
                        If (pFecha >= vli.Fec_Inicio) And (pFecha <= vli.Fec_Final) Then
                            pIdLisPrecio = vli.IdLisPrecio
                            pIsLisPrecioNeto = vli.PrecioNeto
                            Return True
                        ElseIf CurTipoDocto.PreviosDoc And (Not BNuevo Or ListaPrecio <> "") Then
                            If vli.LisPrecio = pLisPrecio Then
                                If vliPrevio Is Nothing Then vliPrevio = vli
                            End If
                        End If
                    End If
                Next
                If Not vliPrevio Is Nothing Then
                    pIdLisPrecio = vliPrevio.IdLisPrecio
                    pIsLisPrecioNeto = vliPrevio.PrecioNeto
                    Return True
                End If

            Else
                If Me.ListaPrecio = pLisPrecio AndAlso ValidaVigenciaLisPrecio(Me, Me.ListaPrecio, pFecha) Then
                    pIdLisPrecio = Me.ListaPrecioID
                    pIsLisPrecioNeto = Me.ListaPrecioNeto
                    Return True
                ElseIf CurTipoDocto.PreviosDoc And (Not BNuevo Or ListaPrecio <> "") Then
                    If Me.ListaPrecio = pLisPrecio Then
                        pIdLisPrecio = Me.ListaPrecioID
                        pIsLisPrecioNeto = Me.ListaPrecioNeto
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
        End If
    End Function

    Private Function BuscarTiposDoctos(ByVal Tdocto As String, ByVal col As Collection, ByRef Mensaje As String, Optional ByVal Tdocto2 As String = "")
    End Function

    ''' <summary>
    ''' Productos is a 1-based Collection, so Index runs from 1 to DetailsCount.
    ''' </summary>
    Public Function Details(ByVal Index As Long) As elvavelDocumentoD
        Return Productos(Index)
    End Function
    Public Function DetailsCount() As Long
        Return Productos.Count
    End Function
    ''' <summary>
    ''' With Index -1 the new detail is appended. Otherwise Index is passed as the After argument of
    ''' Collection.Add, so the detail lands just after position Index; Index 2 makes it item 3.
    ''' </summary>
    Public Function DetailsAdd(Optional ByVal Index As Long = -1) As elvavelDocumentoD
        Dim retornar As New elvavelDocumentoD
        If Index = -1 Then
            Productos.Add(retornar)
        Else
            Productos.Add(retornar, , , Index)
        End If
        Return retornar
    End Function

    ''' <summary>
    ''' Same placement rule as DetailsAdd, but inserts the given detail instead of a new one and
    ''' returns it.
    ''' </summary>
    Public Function AgregarProductos(ByVal dbdetail As elvavelDocumentoD, Optional ByVal Index As Long = -1) As elvavelDocumentoD
        If Index = -1 Then
            Productos.Add(dbdetail)
        Else
            Productos.Add(dbdetail, , , Index)
        End If
        Return dbdetail
    End Function

End Class
End Namespace
