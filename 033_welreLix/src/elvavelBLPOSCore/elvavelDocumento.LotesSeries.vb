' Builds and adjusts the detail lines of a point-of-sale document. It adds product lines, splits
' one line into several by lot or serial number, reapplies price lists, loads register defaults
' and works out exchange rates. Each line these methods create is given the caller's document,
' general parameters and calculator before InicializarValores runs. Several of them then copy a
' template line before setting lot, serial, warehouse, location, expiry and quantity. Lot and
' serial splitting inserts the new lines at computed positions in Productos, next to their source
' line. Option Compare Text makes every string comparison here case-insensitive, including tipo
' values and currency codes.
Option Compare Text
Option Explicit On
Imports ElvavelComLib.elvavelCLCalculos
Imports ElvavelGeneral.Parametros
Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento
    Implements brimeMex.brimeMex.IVigencia
    ''' <summary>
    ''' Reprices every line against the current price list and then recalculates the document
    ''' totals, either through RecalcularProductos on a parity change or through the calculator.
    ''' </summary>
    Private Sub Update_Precio(ByVal IsParidad As Boolean, ByVal IsLPrecio As Boolean, ByVal IsImptosLP As Boolean, ByVal ChkValueLP As Boolean)

        ' Document types that do not use a price list are left untouched.
        If Not CurTipoDocto.ListaPrecio Then Exit Sub
        Dim boperar As Boolean
        Dim Prod As elvavelDocumentoD
        For Each Prod In Productos
            With Prod
                ' Lines with an empty product code are skipped; boperar records that at least one
                ' line was repriced, so totals are recomputed only when something changed.
                If .producto <> "" Then
                    .Update_Precio(IsParidad, IsLPrecio, IsImptosLP, ChkValueLP)
                    boperar = True
                End If
            End With
        Next

        ' A parity change always goes through RecalcularProductos, even if no line was repriced;
        ' otherwise CalculateAll recomputes the whole document.
        If IsParidad Then
            Call RecalcularProductos(False, True)
        ElseIf boperar = True Then
            If Not calc.CalculateAll Then
                ' When CalculateAll fails with SysErrorRow above zero, no message is shown here;
                ' only a failure without an error row raises the generic box.
                If calc.SysErrorRow > 0 Then
                Else
                    MsgBox("Error al calcular valores del documento", MsgBoxStyle.Exclamation)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the current register's warehouse, site, salesperson, cost centre, price list, the
    ''' sixty analysis fields, zone and account type into the document's Def_ fields. No result is
    ''' assigned, so the Boolean returned is False.
    ''' </summary>
    Public Function SeteaCaja() As Boolean
        Def_Bodega = CurCajaPOS.BodegaC
        Def_CodLocal = CurCajaPOS.LocalC
        Def_Vendedor = CurCajaPOS.Vendedor
        Def_CentroCosto = CurCajaPOS.CentroCosto
        Def_ListaPrecio = CurCajaPOS.ListaPrecioC
        Def_Analisis = CurCajaPOS.Analisis
        Def_Analisis1 = CurCajaPOS.Analisis1
        Def_Analisis2 = CurCajaPOS.Analisis2
        Def_Analisis3 = CurCajaPOS.Analisis3
        Def_Analisis4 = CurCajaPOS.Analisis4
        Def_Analisis5 = CurCajaPOS.Analisis5
        Def_Analisis6 = CurCajaPOS.Analisis6
        Def_Analisis7 = CurCajaPOS.Analisis7
        Def_Analisis8 = CurCajaPOS.Analisis8
        Def_Analisis9 = CurCajaPOS.Analisis9
        Def_Analisis10 = CurCajaPOS.Analisis10
        Def_Analisis11 = CurCajaPOS.Analisis11
        Def_Analisis12 = CurCajaPOS.Analisis12
        Def_Analisis13 = CurCajaPOS.Analisis13
        Def_Analisis14 = CurCajaPOS.Analisis14
        Def_Analisis15 = CurCajaPOS.Analisis15
        Def_Analisis16 = CurCajaPOS.Analisis16
        Def_Analisis17 = CurCajaPOS.Analisis17
        Def_Analisis18 = CurCajaPOS.Analisis18
        Def_Analisis19 = CurCajaPOS.Analisis19
        Def_Analisis20 = CurCajaPOS.Analisis20
        Def_Analisis21 = CurCajaPOS.Analisis21
        Def_Analisis22 = CurCajaPOS.Analisis22
        Def_Analisis23 = CurCajaPOS.Analisis23
        Def_Analisis24 = CurCajaPOS.Analisis24
        Def_Analisis25 = CurCajaPOS.Analisis25
        Def_Analisis26 = CurCajaPOS.Analisis26
        Def_Analisis27 = CurCajaPOS.Analisis27
        Def_Analisis28 = CurCajaPOS.Analisis28
        Def_Analisis29 = CurCajaPOS.Analisis29
        Def_Analisis30 = CurCajaPOS.Analisis30
        Def_Analisis31 = CurCajaPOS.Analisis31
        Def_Analisis32 = CurCajaPOS.Analisis32
        Def_Analisis33 = CurCajaPOS.Analisis33
        Def_Analisis34 = CurCajaPOS.Analisis34
        Def_Analisis35 = CurCajaPOS.Analisis35
        Def_Analisis36 = CurCajaPOS.Analisis36
        Def_Analisis37 = CurCajaPOS.Analisis37
        Def_Analisis38 = CurCajaPOS.Analisis38
        Def_Analisis39 = CurCajaPOS.Analisis39
        Def_Analisis40 = CurCajaPOS.Analisis40
        Def_Analisis41 = CurCajaPOS.Analisis41
        Def_Analisis42 = CurCajaPOS.Analisis42
        Def_Analisis43 = CurCajaPOS.Analisis43
        Def_Analisis44 = CurCajaPOS.Analisis44
        Def_Analisis45 = CurCajaPOS.Analisis45
        Def_Analisis46 = CurCajaPOS.Analisis46
        Def_Analisis47 = CurCajaPOS.Analisis47
        Def_Analisis48 = CurCajaPOS.Analisis48
        Def_Analisis49 = CurCajaPOS.Analisis49
        Def_Analisis50 = CurCajaPOS.Analisis50
        Def_Analisis51 = CurCajaPOS.Analisis51
        Def_Analisis52 = CurCajaPOS.Analisis52
        Def_Analisis53 = CurCajaPOS.Analisis53
        Def_Analisis54 = CurCajaPOS.Analisis54
        Def_Analisis55 = CurCajaPOS.Analisis55
        Def_Analisis56 = CurCajaPOS.Analisis56
        Def_Analisis57 = CurCajaPOS.Analisis57
        Def_Analisis58 = CurCajaPOS.Analisis58
        Def_Analisis59 = CurCajaPOS.Analisis59
        Def_Analisis60 = CurCajaPOS.Analisis60
        Def_Zona = CurCajaPOS.Zona
        Def_TipoCta = CurCajaPOS.Tipo
    End Function
    ''' <summary>
    ''' Adds a product line after Row, validates the product code and, if it is accepted, fills lot,
    ''' warehouse, location, quantity and delivery date. Returns False and removes the line when
    ''' validation fails.
    ''' </summary>
    Public Function AgregarNuevoProducto(ByVal Row As Long, ByVal Producto As String, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByVal lote As String, ByVal bodega As String, ByVal ubicacion As String, Optional ByVal CANTIDAD As Double = 0) As Boolean
        With Me
            Dim Producto1 As New elvavelDocumentoD
            .DetailsAdd()
            ' The new line is read from Details(Row + 1), so Row is the index of the line that
            ' precedes it.
            Producto1 = .Details(Row + 1)

            Producto1.Documento = New elvavelDocumento
            Producto1.Documento = DocumentoMG
            Producto1.ParamGeneral = paramgeneralMg
            Producto1.calc = DbcalcMg
            Producto1.InicializarValores()
            ' swValidaProd stays True while the product code is set and validated, and is cleared
            ' only once validation passes.
            Producto1.swValidaProd = True
            Producto1.producto = Producto
            If CurTipoDocto.ProdLote Then Producto1.Lote = lote
            Producto1.bnuevo = True
            Producto1.Detalle = Producto1
            If Not Producto1.validaProductos(Producto1.producto) Then
                ' On a rejected product, the last item of Productos is removed and the caller gets
                ' False.
                Productos.Remove(Productos.Count)
                Return False
            Else
                ' The lot is applied again after validation. Warehouse and location override the
                ' line only when non-empty and used by the document type. A CANTIDAD of zero
                ' leaves the quantity as validation set it.
                If CurTipoDocto.ProdLote Then Producto1.Lote = lote
                If CurTipoDocto.ProdBodega And bodega <> "" Then Producto1.Bodega = bodega
                If CurTipoDocto.ProdUbicacion And ubicacion <> "" Then Producto1.Ubicacion = ubicacion
                If CANTIDAD <> 0 Then Producto1.CantidadIngreso = CANTIDAD

                Producto1.swValidaProd = False
                ' When the document type uses delivery dates, the new line copies the first line's
                ' delivery date. If that date formats as "0:00:00" under GeneralDate, it is
                ' treated as unset and the document Fecha is used instead.
                If CurTipoDocto.ProdFechaEntrega Then
                    If Productos.Count > 0 Then
                        If FormatDateTime(Productos(1).fechaentrega, DateFormat.GeneralDate) <> "0:00:00" Then
                            Producto1.FechaEntrega = Productos(1).fechaentrega
                        Else
                            Producto1.FechaEntrega = Fecha
                        End If
                    End If
                End If

                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Adds an empty line given the caller's document, parameters and calculator, with no product,
    ''' validation or bnuevo flag. Unlike the other adders, it reads the new line from Details(Row),
    ''' not Row + 1.
    ''' </summary>
    Public Sub AgregarNuevaLinea(ByVal Row As Long, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc)
        With Me
            Dim Producto1 As New elvavelDocumentoD
            .DetailsAdd()
            Producto1 = .Details(Row)

            Producto1.Documento = New elvavelDocumento
            Producto1.Documento = DocumentoMG
            Producto1.ParamGeneral = paramgeneralMg
            Producto1.calc = DbcalcMg
            Producto1.InicializarValores()
            Producto1.Detalle = Producto1
        End With
    End Sub

    ''' <summary>
    ''' Adds one more serial line at Details(Row + 1). The line copies Prod through
    ''' CopiarPrimeraSerie, then takes its own serial and quantity and is flagged bnuevo.
    ''' </summary>
    Public Sub AgregarNuevaSerie(ByVal Row As Long, ByVal Prod As elvavelDocumentoD, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByVal serie As String, ByVal cantidad As Double)
        With Me
            Dim Producto1 As New elvavelDocumentoD
            .DetailsAdd()
            Producto1 = .Details(Row + 1)

            Producto1.Documento = New elvavelDocumento
            Producto1.Documento = DocumentoMG
            Producto1.ParamGeneral = paramgeneralMg
            Producto1.calc = DbcalcMg
            Producto1.InicializarValores()
            Producto1.CopiarPrimeraSerie(Prod)
            Producto1.Serie = serie
            Producto1.CantidadIngreso = cantidad
            Producto1.bnuevo = True
        End With
    End Sub
    ''' <summary>
    ''' Spreads the Series collection over lines. The first serial overwrites the line after rowA,
    ''' and each later one is appended by AgregarNuevaSerie using that first line as template.
    ''' FilaAdd returns the line count before any append, marking where added lines begin. An empty
    ''' Series changes only FilaAdd.
    ''' </summary>
    Public Sub AgregarSeries(ByVal rowA As String, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByRef FilaAdd As Long)
        FilaAdd = Productos.Count
        Dim Prod As elvavelDocumentoD
        Dim Row As Long
        Dim i As Integer
        Row = rowA
        For i = 1 To Series.Count
            If i = 1 Then
                Prod = Details(Row + 1)
                Prod.Serie = Series.Item(i).serie
                Prod.CantidadIngreso = Series(i).cantidad
            Else
                ' Row is reset to the current line count before each append, so
                ' AgregarNuevaSerie's Row + 1 points just past the existing lines.
                Row = Productos.Count
                AgregarNuevaSerie(Row, Prod, DocumentoMG, paramgeneralMg, DbcalcMg, Series(i).serie, Series(i).cantidad)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Prepares the lot/serial choices for the line at index and returns ParamComercial.SerieLotes.
    ''' </summary>
    Public Function AsignarLoteSerie(ByVal index As Integer, ByVal Tipo As String, ByVal productoing As String, ByVal bodegaing As String, ByVal UbicacionIng As String, ByVal Loteing As String, ByVal CantidadIng As Double) As Collection
        Dim ColAsigLoteSerie As New Collection
        Dim Prod As elvavelDocumentoD
        Dim bfindseries As Boolean
        With Me

            Prod = .Productos(index)
            ' The grid table is replaced on every call, so rows loaded for an earlier line do not
            ' remain in it.
            ParamComercial.DtGrSerieLotes = New DataTable
            ' FindSeries fills ColAsigLoteSerie only when both the document type and the product
            ' handle serials; otherwise an empty collection is passed on to SetearValoresProp.
            If CurTipoDocto.ProdSerie And Prod.DefProd.Prod_Serie Then
                bfindseries = FindSeries(ColAsigLoteSerie)
            End If
            ' The lookup takes product, warehouse, location and lot, plus this document's type,
            ' number and projected-inventory factor. SetearValoresProp then applies the requested
            ' quantity and the collected serials.
            ParamComercial.LeerSerieLotes(Tipo, ParamComercial, productoing, bodegaing, UbicacionIng, TipoDocto, Correlativo, CurTipoDocto.FactorInvProyectado, Loteing)
            ParamComercial.SetearValoresProp(productoing, CantidadIng, Tipo, ColAsigLoteSerie)
        End With
        Return ParamComercial.SerieLotes
    End Function
    ''' <summary>
    ''' Turns a collection of lot/serial picks into lines. The first pick fills the line after rowA,
    ''' and each later pick is inserted after it by AgregarNuevoLoteSerie. Any quantity not covered
    ''' by the picks goes on one extra unassigned line. Prod1 serves as the template for every
    ''' inserted line.
    ''' </summary>
    Public Sub AgregarLotes(ByVal rowA As String, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByVal Col As Collection, ByRef FilaAdd As Long, ByVal cantidad As Double)
        Dim i As Integer, nrows As Integer

        Dim Prod1 As New elvavelDocumentoD
        Dim suma As Double
        FilaAdd = Productos.Count
        Dim Row As Long
        Row = rowA
        nrows = 0
        For i = 1 To Col.Count
            nrows += 1
            If i = 1 Then
                Prod1 = Details(Row + 1)
                Prod1.Lote = Col.Item(i).lote
                Prod1.Serie = Col.Item(i).serie
                Prod1.CantidadIngreso = Col.Item(i).cantidad
                If CurTipoDocto.ProdBodega Then Prod1.Bodega = Col.Item(i).bodega
                If CurTipoDocto.ProdUbicacion And Prod1.DefProd.Prod_Ubicacion Then Prod1.Ubicacion = Col.Item(i).ubicacion
                If CurTipoDocto.ProdFechaVcto And Prod1.DefProd.Prod_FechaVcto Then Prod1.FechaVcto = Col.Item(i).fechavcto
                ' suma starts at zero and gets the first line's quantity here; later quantities
                ' are added through AgregarNuevoLoteSerie's ByRef Totalcantidad.
                suma = suma + Prod1.CantidadIngreso
            Else
                Row = Productos.Count
                AgregarNuevoLoteSerie(Row, Prod1, DocumentoMG, paramgeneralMg, DbcalcMg, Col.Item(i).lote, _
                                      Col.Item(i).serie, Col.Item(i).cantidad, nrows, rowA, suma, _
                                      Col.Item(i).bodega, Col.Item(i).ubicacion, Col.Item(i).fechavcto)
            End If
        Next
        ' Example: cantidad 10 with picks of 4 and 3 gives suma 7, so a line of 3 with blank lot
        ' and serial is added. An empty Col adds nothing.
        If Col.Count > 0 And cantidad <> suma Then
            nrows += 1
            Row = Productos.Count
            AgregarNuevoLoteSerie(Row, Prod1, DocumentoMG, paramgeneralMg, DbcalcMg, "", "", cantidad - suma, nrows, rowA, 0, "", "", "01/01/1900")
        End If

    End Sub

    ''' <summary>
    ''' Inserts a copy of Prod carrying the given lot, serial, warehouse, location, expiry and
    ''' quantity, then recalculates it and adds its quantity to Totalcantidad.
    ''' </summary>
    Public Sub AgregarNuevoLoteSerie(ByVal Row As Long, ByVal Prod As elvavelDocumentoD, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByVal Lote As String, ByVal serie As String, ByVal cantidad As Double, ByRef nRows As Integer, ByVal index As Integer, ByRef Totalcantidad As Double, ByVal BodegaSL As String, ByVal UbicacionSl As String, ByVal fechaVctoSl As Date)
        Dim Prod1 As New elvavelDocumentoD
        ' The fourth Add argument is the position to insert after, index + nRows - 1, so
        ' successive calls with rising nRows stack the lines in order.
        Productos.Add(Prod1, , , index + 1 + nRows - 2)

        Prod1.Documento = New elvavelDocumento
        Prod1.Documento = DocumentoMG
        Prod1.ParamGeneral = paramgeneralMg
        Prod1.calc = DbcalcMg
        Prod1.InicializarValores()
        ' The template is copied first so the values set next replace the copied ones. Each field
        ' is set only when both document type and product definition allow it; warehouse needs
        ' only the document type.
        Prod1.ReplicarProducto(Prod)
        If CurTipoDocto.ProdLote And Prod1.DefProd.Prod_Lote Then Prod1.Lote = Lote
        If CurTipoDocto.ProdSerie And Prod1.DefProd.Prod_Serie Then Prod1.Serie = serie
        If CurTipoDocto.ProdBodega Then Prod1.Bodega = BodegaSL
        If CurTipoDocto.ProdUbicacion And Prod1.DefProd.Prod_Ubicacion Then Prod1.Ubicacion = UbicacionSl
        If CurTipoDocto.ProdFechaVcto And Prod1.DefProd.Prod_FechaVcto Then Prod1.FechaVcto = fechaVctoSl
        Prod1.CantidadIngreso = cantidad
        Prod1.bnuevo = True
        ' Totalcantidad grows by the quantity stored on the line, which AgregarLotes compares
        ' against the requested total.
        Totalcantidad += Prod1.CantidadIngreso
        Prod1.Calc_Update(Prod1, DocumentoMG, DbcalcMg, True)
    End Sub
    ' agrega las nuevas filas en el caso que sea una serie
    Public Sub AbrirLoteSerie(ByVal tipo As String, ByVal Row As Long, ByVal DocumentoMG As elvavelDocumento, ByVal paramgeneralMg As ElvavelParamGenerales, ByVal DbcalcMg As DBCAlc, ByVal Lote As String, ByVal serie As String, ByVal cantidad As Double, ByRef nRows As Integer, ByVal index As Integer)
        ' Splits line index + 1 into one line per unit for "serie" and "SerieLote" types; matching
        ' ignores case. Other types get one zero-quantity line with the given lot and serial.
        ' nRows returns how many lines were inserted.
        Dim Prod1 As elvavelDocumentoD
        Dim Prod As elvavelDocumentoD
        Dim FilasInsertar As Double
        Dim i As Integer
        Prod = Me.Productos(index + 1)

        If tipo = "serie" Or tipo = "SerieLote" Then
            nRows = IIf(Math.Abs(Prod.CantidadIngreso) > 100, 100, Int(Math.Abs(Prod.CantidadIngreso) - 1))
            ' The source line keeps the rest of the quantity with its sign. Example: 5 gives nRows
            ' 4 and the source keeps 1; -3 gives nRows 2 and the source keeps -1; 2.5 gives nRows
            ' 1 and the source keeps 1.5.
            nRows = Int(Math.Abs(Prod.CantidadIngreso) - 1)
            Prod.CantidadIngreso = (Math.Abs(Prod.CantidadIngreso) - nRows) * Math.Sign(Prod.CantidadIngreso)
            ' An empty serial becomes 0 so GetSerieMask has a numeric base to count from.
            If Prod.Serie = "" Then
                Prod.Serie = 0
            End If
            Prod.Calc_Update(Prod, Me, calc, True)
        Else
            nRows = 1
        End If

        FilasInsertar = nRows

        For i = 1 To nRows
            Prod1 = New elvavelDocumentoD
            Productos.Add(Prod1, , , index + 1)

            Prod1.Documento = New elvavelDocumento
            Prod1.Documento = DocumentoMG
            Prod1.ParamGeneral = paramgeneralMg
            Prod1.calc = DbcalcMg
            Prod1.InicializarValores()
            Prod1.ReplicarProducto(Prod)
            Prod1.Lote = Lote
            If tipo = "Serie" Or tipo = "SerieLote" Then
                ' The offset from the source serial is FilasInsertar, running from nRows down to
                ' 1.
                Prod1.Serie = GetSerieMask(Prod.Serie, FilasInsertar, nRows, Prod.DefProd.Prod_MascaraSerie)
            Else
                Prod1.Serie = serie
            End If
            ' Serial lines each carry one unit with the source quantity's sign; other types start
            ' at zero.
            Prod1.CantidadIngreso = IIf(tipo = "Serie" Or tipo = "SerieLote", Math.Sign(Prod.CantidadIngreso), 0.0)
            Prod1.bnuevo = True
            Prod1.Calc_Update(Prod1, DocumentoMG, DbcalcMg, True)
            FilasInsertar = FilasInsertar - 1
        Next i
    End Sub

    ''' <summary>
    ''' Returns the serial that is i steps after Pserie. With a mask, Pserie is read as hexadecimal;
    ''' without one, a trailing number is incremented, or i is appended.
    ''' </summary>
    Private Function GetSerieMask(ByRef Pserie As String, ByVal i As Double, ByVal Filas As Double, ByVal MascaraSerie As String) As String
        Dim Lserie As String, Lprefijo As String


        If Len(MascaraSerie) > 0 Then

            ' Example: "1F" is 31, plus 2 gives 33, returned as "21".
            Return Dec2Base(CDbl(Base2Dec(Pserie, 16)) + i, 16)
        Else


            ' Grows a suffix from the right while it is numeric; at the first non-numeric suffix,
            ' Lprefijo takes everything before the digits. Example: "AB12" gives Lserie "12" and
            ' Lprefijo "AB".
            For j As Integer = 1 To Len(Pserie)
                If IsNumeric(Microsoft.VisualBasic.Right(Pserie, j)) Then
                    Lserie = Microsoft.VisualBasic.Right(Pserie, j)
                Else
                    Lprefijo = Microsoft.VisualBasic.Left(Pserie, Len(Pserie) - (j - 1))

                    Exit For
                End If
            Next

            If IsNumeric(Pserie) Then
                ' A fully numeric serial is incremented as a number; Trim removes the leading
                ' space Str adds.
                Return Trim(Str(CDbl(Pserie) + i))
            Else

                If Len(Pserie) > Len(Lserie) Then
                    If IsNumeric(Lserie) Then

                        ' Example: "AB12" with i 3 gives "AB15".
                        Return Lprefijo + CStr(CDbl(Lserie) + i)
                    Else
                        ' A serial with no trailing digits gets i appended, e.g. "ABC" with i 2
                        ' gives "ABC2".
                        Return Trim(Pserie & Trim(Str(i)))
                    End If
                Else
                    Return Trim(Pserie & Trim(Str(i)))
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Converts a number to base BaseX by repeated division, prepending each remainder's digit.
    ''' Example: 33 gives remainder 1, then 2, so "21". For 0 the loop never runs and the result
    ''' keeps its default.
    ''' </summary>
    Public Function Dec2Base(ByVal DecNum As Double, Optional ByVal BaseX As Integer = 16) As String
        Dim AuxDecNum As Double

        While DecNum <> 0
            AuxDecNum = DecNum - Int(DecNum / BaseX) * BaseX
            Dec2Base = Mid("0123456789ABCDEF", AuxDecNum + 1, 1) & Dec2Base
            DecNum = Int(DecNum / BaseX)
        End While
    End Function
    ''' <summary>
    ''' Converts a base-Base string to a decimal string, reading digits right to left; letters are
    ''' upper-cased first.
    ''' </summary>
    Public Function Base2Dec(ByVal BaseNum As String, Optional ByVal Base As Integer = 16) As String
        Dim Valor As Double, Valor_dec As Double
        Dim ptr As Double
        Dim siguiente_caracter As String

        Valor_dec = 0
        Valor = 1
        ' Characters other than 0-9 and A-F add nothing but still move the place value up.
        ' Example: "1F" gives 15*1 + 1*16 = 31.
        For ptr = Len(BaseNum) To 1 Step -1
            siguiente_caracter = UCase(Mid(BaseNum, ptr, 1))
            If siguiente_caracter = "0" Then
                Valor_dec = Valor_dec + (Valor * 0)
            Else
                If siguiente_caracter = "1" Then
                    Valor_dec = Valor_dec + (Valor * 1)
                Else
                    If siguiente_caracter = "2" Then
                        Valor_dec = Valor_dec + (Valor * 2)
                    Else
                        If siguiente_caracter = "3" Then
                            Valor_dec = Valor_dec + (Valor * 3)
                        Else
                            If siguiente_caracter = "4" Then
                                Valor_dec = Valor_dec + (Valor * 4)
                            Else
                                If siguiente_caracter = "5" Then
                                    Valor_dec = Valor_dec + (Valor * 5)
                                Else
                                    If siguiente_caracter = "6" Then
                                        Valor_dec = Valor_dec + (Valor * 6)
                                    Else
                                        If siguiente_caracter = "7" Then
                                            Valor_dec = Valor_dec + (Valor * 7)
                                        Else
                                            If siguiente_caracter = "8" Then
                                                Valor_dec = Valor_dec + (Valor * 8)
                                            Else
                                                If siguiente_caracter = "9" Then
                                                    Valor_dec = Valor_dec + (Valor * 9)
                                                Else
                                                    If siguiente_caracter = "A" Then
                                                        Valor_dec = Valor_dec + (Valor * 10)
                                                    Else
                                                        If siguiente_caracter = "B" Then
                                                            Valor_dec = Valor_dec + (Valor * 11)
                                                        Else
                                                            If siguiente_caracter = "C" Then
                                                                Valor_dec = Valor_dec + (Valor * 12)
                                                            Else
                                                                If siguiente_caracter = "D" Then
                                                                    Valor_dec = Valor_dec + (Valor * 13)
                                                                Else
                                                                    If siguiente_caracter = "E" Then
                                                                        Valor_dec = Valor_dec + (Valor * 14)
                                                                    Else
                                                                        If siguiente_caracter = "F" Then
                                                                            Valor_dec = Valor_dec + (Valor * 15)
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Valor = Valor * Base
        Next
        ' An empty BaseNum gives "0"; Trim removes the leading space Str puts before positive
        ' values.
        Base2Dec = Trim(Str(Valor_dec))
    End Function


    ''' <summary>
    ''' Returns the factor for pMoneda against the document currency. It is 1 for the document
    ''' currency or an empty code, 1 / Paridad for the base currency, and otherwise that currency's
    ''' parity divided by Paridad.
    ''' </summary>
    Public Function Get_Tasa(ByVal pMoneda As String) As Double
        Dim i As Integer
        Dim paridadDia As Double
        If pMoneda = Moneda Or Len(pMoneda) = 0 Then
            Return 1
        ElseIf pMoneda = ParamG.MonedaBase Then
            Return 1 / Paridad
        Else
            For i = 1 To ParamG.Monedas.Count
                If ParamG.Monedas(i).codigo = pMoneda Then
                    Call ParamComercial.LeerParidadDia(ParamComercial, ParamG.Monedas(i).codigo(), Fecha)
                    paridadDia = ParamComercial.ParidadDia
                    ' The day's parity for the document Fecha is used when non-zero, else the
                    ' currency's stored Paridad. Example: daily 900 with document Paridad 1.5
                    ' gives 600. A code not found in Monedas falls through and returns 0.
                    Return CDbl(IIf(paridadDia <> 0, paridadDia, ParamG.Monedas(i).Paridad)) / Paridad
                End If
            Next
        End If

    End Function
End Class
End Namespace
