' Decides whether one column of a document line may be edited, and returns the reason when it may
' not. It also checks the line's quantity against stock, finds a product's default location in a
' warehouse, checks that a location exists, and gets a tiered price. All of these read shared
' state of the line and its parent: Documento, DefProd, HavePost, CorrelativoOrigen and
' ParamGeneral. Locations and tiered prices are handled by a data-access object built on each call
' and bound to Documento. Option Compare Text makes every string comparison here case-insensitive,
' so a Column of "producto" or "auxvalor2" matches the cases below.
Option Compare Text


Namespace elvavelBLPOSCore
    Partial Public Class elvavelDocumentoD
        Implements brimeMex.brimeMex.IDocumentoD


        ''' <summary>
        ''' Members without an explicit value follow the one before it. So fdc_Serie is 7,
        ''' fdc_FechaVcto is 11, fdc_DoctoOrigen is 17, fdc_Bodega is 21 and fdc_Ubicacion2 is 23;
        ''' fdc_SysMaxColumns equals fdc_SubTotalIngreso's value, 6.
        ''' </summary>
        Public Enum fdc_Columns As Integer
            fdc_Producto                'Codigo
            fdc_Descripcion             'Descripcion
            fdc_UnidadIngreso           'UnidadI
            fdc_CantidadIngreso         'Cantidad I
            fdc_precioingreso           'Precio I
            fdc_PorcentajeDR1           'Porcentaje Dr/Ar
            fdc_SubTotalIngreso             'Subtotal I
            fdc_Serie             'Serie
            fdc_Lote = 10             'Lote
            fdc_FechaVcto         'Fecha Vcto
            fdc_FechaEntrega            'Vencto.
            fdc_TipoDoctoOrigen = 16        'TD Origen
            fdc_DoctoOrigen           ' Documento Origen
            fdc_SaldoOrigen             ' Saldo Origen
            fdc_Comentario               'Comment
            fdc_CantidadAsignada        'Asig
            fdc_Bodega
            fdc_Ubicacion
            fdc_Ubicacion2
            fdc_ProdAlias = 47
            fdc_SysMaxColumns = 6
        End Enum

        Private Structure TabImpto_Type
            Dim idx As Integer
            Dim idlp As Long
            Dim Fijo As Double
            Dim Tasa As Double
            Dim FijoAcum As Double
            Dim TasaAcum As Double
            Dim FijoLP As Double
            Dim MonedaLP As String
        End Structure
#Region " FUNCTION Enabled (Public, Boolean) "
        ''' <summary>
        ''' Callers pass a column name and read the reason back through Msgerr; the result is True
        ''' only when Msgerr ends up empty. The checks run in a fixed order: document-level blocks,
        ''' then the Ok override, then column-specific rules, then auxiliary columns. A later rule
        ''' can overwrite the message from an earlier one.
        ''' </summary>
        Public Function Enabled(ByVal Column As String, _
                                ByVal PermisoME As Boolean, _
                                Optional ByVal IdxAux As Integer = 0, _
                                Optional ByRef Msgerr As String = "") As Boolean
            Dim Algunlp As Boolean
            Dim Ok As Boolean
            Dim idx As Integer

            ' True when any of the five tiered maximum discounts is set. The discount cases then
            ' check the tier's own limit instead of the general Prod_LPMaxDesc.
            Algunlp = DefProd.Prod_LPMaxDesc1 <> 0 Or DefProd.Prod_LPMaxDesc2 <> 0 Or DefProd.Prod_LPMaxDesc3 <> 0 Or _
                        DefProd.Prod_LPMaxDesc4 <> 0 Or DefProd.Prod_LPMaxDesc5 <> 0
            'Fecha 04/02/2008
            Ok = (PermisoME) And (Documento.Lock_Level = 2) And (Documento.Vigencia = "S") And _
                (Documento.centraliza <> "S") And _
                ((Column <> "Producto") And (Column <> "Cantidad") And _
                (Column <> "Unidad") And (Column <> "precioingreso") And _
                (Column <> "Descuento"))

            ' Only the first matching block applies: the lock outranks posted references, which
            ' outrank a missing price list. A posted line still allows CantidadIngreso; plain
            ' "Cantidad" is a different name and is blocked.
            If Documento.Lock_Level > 1 Then
                Msgerr = Documento.Lock_Info
            ElseIf HavePost And Column <> "CantidadIngreso" Then
                Msgerr = "No se puede modificar esta línea porque es referenciada por otro(s) documento(s)"
            ElseIf Documento.CurTipoDocto.ListaPrecio And Documento.ListaPrecioID = 0 Then
                Msgerr = "Falta ingresar Lista de Precios"
            End If

            ' Leaves early only when a message is already set and Ok is False; Enabled is then
            ' never assigned, so it returns False. When Ok is True the column checks below still
            ' run, and a message set above is cleared first.
            If (Len(Msgerr) <> 0) And (Not Ok) Then Exit Function
            If Ok Then Msgerr = ""

            Select Case Column
                Case "Producto"

                    If CorrelativoOrigen <> 0 Then
                        Msgerr = "No se puede modificar código de Producto en líneas obtenidas de documentos de Origen"
                    ElseIf HavePost Then
                        Msgerr = "No se puede modificar este valor porque la línea es referenciada por otro(s) documento(s)"
                    End If

                Case "Cantidad", "Unidad"
                    ' Quantity and unit have no rules of their own; this clears any message passed
                    ' in by the caller.
                    Msgerr = ""

                Case Is = "precio"

                    ' Both checks run in turn, so when both apply the privilege message replaces
                    ' the price-list message. The price-list message depends on whether the
                    ' product has a list at all, Prod_LPId 0, or has a list price that must be
                    ' kept.
                    If Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_LPMaxDesc = 0 Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifPrecio Then
                        Msgerr = "Usuario no tiene privilegios para modificar el precio "
                    End If

                Case Is = "PorcentajeDr"
                    ' With a price list, editing is blocked when no tier limits exist and the
                    ' general limit is 0. It is also blocked when tiers exist and tier 1's limit
                    ' is 0; this case and PorcentajeDr1 test the same tier.
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc1 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "PorcentajeDr1"
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc1 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "PorcentajeDr2"
                    ' Same rule as tier 1, applied to tier 2's limit; the cases below do the same
                    ' for tiers 3, 4 and 5.
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc2 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "PorcentajeDr3"
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc3 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "PorcentajeDr4"
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc4 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "PorcentajeDr5"
                    If Documento.CurTipoDocto.ListaPrecio And ((Not Algunlp And DefProd.Prod_LPMaxDesc = 0) Or (Algunlp And DefProd.Prod_LPMaxDesc5 = 0)) Then
                        Msgerr = IIf(DefProd.Prod_LPId = 0, "No existe precio para este producto", "Se debe mantener el precio de Lista")
                    End If
                    If Not Documento.SysModifDescRec Then
                        Msgerr = "Usuario no tiene privilegios para modificar el porcentaje de descuento/recargo"
                    End If

                Case Is = "Serie"
                    ' The product and the document type must both allow series. On a line copied
                    ' from an origin document, the series is locked only when the origin supplied
                    ' one.
                    If Not DefProd.Prod_Serie Or Not Documento.CurTipoDocto.ProdSerie Then
                        Msgerr = "Este producto no acepta Serie"
                    ElseIf CorrelativoOrigen <> 0 And Len(SerieOrigen) <> 0 Then
                        Msgerr = "No se puede modificar Serie en líneas obtenidas de documentos de Origen"
                    ElseIf HavePost Then
                        Msgerr = "No se puede modificar este valor porque la línea es referenciada por otro(s) documento(s)"
                    End If

                Case Is = "Lote"
                    ' Same pattern as Serie, applied to lots and LoteOrigen.
                    If Not DefProd.Prod_Lote Or Not Documento.CurTipoDocto.ProdLote Then
                        Msgerr = "Este producto no acepta Lote"
                    ElseIf CorrelativoOrigen <> 0 And Len(LoteOrigen) <> 0 Then
                        Msgerr = "No se puede modificar Lote en líneas obtenidas de documentos de Origen"
                    ElseIf HavePost Then
                        Msgerr = "No se puede modificar este valor porque la línea es referenciada por otro(s) documento(s)"
                    End If

                Case Is = "FechaVcto"
                    If Not DefProd.Prod_FechaVcto Or Not Documento.CurTipoDocto.ProdFechaVcto Then
                        Msgerr = "Este producto no acepta Fecha de Vencimiento"
                    ElseIf CorrelativoOrigen <> 0 And FechaVctoOrigen <> CDate("01/01/1900") Then
                        Msgerr = "No se puede modificar Fecha de Vencimiento en líneas obtenidas de documentos de Origen"
                    ElseIf HavePost Then
                        Msgerr = "No se puede modificar este valor porque la línea es referenciada por otro(s) documento(s)"
                    End If
            End Select
            Try
                ' Only the single character after "AuxValor" is read as the index, so "AuxValor3"
                ' gives idx 3. Any exception in this block, such as a non-digit there, is caught
                ' and leaves Msgerr as it stood.
                If Mid(Column, 1, 8) = "AuxValor" Then
                    idx = CInt(Mid(Column, 9, 1))
                    If Not Documento.CurTipoDocto.IsAuxContab Then
                        Msgerr = "Este documento no acepta auxiliares contables"
                    ElseIf Not Documento.CurTipoDocto.ProdAux(idx) Then
                        Msgerr = "Este documento no acepta este auxiliar"
                    ElseIf DefProd.Prod_Aux(idx) = 0 Then
                        Msgerr = "Este producto no acepta este auxiliar"
                    End If
                End If
            Catch x As Exception
            End Try

            Enabled = (Msgerr = "")
        End Function
#End Region

#Region " FUNCTION CheckStockLine (Private, Boolean) "

        ''' <summary>
        ''' Returns True when stock need not be checked or suffices, and leaves the result False on
        ''' a shortfall. DIFSTOCK is written only on that shortfall path. ProductoVS is set before
        ''' any check, so it is updated even when the check is skipped.
        ''' </summary>
        Private Function CheckStockLine( _
                                        ByVal documento As elvavelDocumento, _
                                       ByRef DIFSTOCK As Double, _
                                        ByVal productoS As String) As Boolean

            Dim CantidadIng As Double
            documento.ProductoVS = productoS
            If Not ParamGeneral.StockXLinea Then
                'Si no esta activa la opcion StockXLíneas o la línea
                'tiene factor inv. proyectado 0, no se controla lo anterior.
                CheckStockLine = True
                Exit Function
            End If
            ' Only documents that move real or projected inventory, are approved ("S") and are not
            ' "A" are checked.
            If ((documento.CurTipoDocto.FactorInventario <> 0 Or documento.CurTipoDocto.FactorInvProyectado <> 0) And _
                documento.Aprobacion = "S" And documento.Vigencia <> "A") Then

                ' ValidaFin is switched off for the duration of Check_StocksIng and restored to
                ' True afterwards on both outcomes.
                documento.ValidaFin = False
                If (Not documento.Check_StocksIng(documento, True, False)) Then
                    ' The quantity is converted to base units to compare with faltanteS, then the
                    ' result is converted back. Example: 3 units of Prod_UnidadAlt with factor 12
                    ' give 36; a shortfall of 10 gives 26, and 26/12 ≈ 2.17 is returned. A
                    ' shortfall of 40 gives a negative amount, which is clamped to 0.
                    If (UnidadIngreso = DefProd.Prod_UnidadAlt) And (DefProd.Prod_FactorAlt <> 0) Then
                        CantidadIng = CantidadIngreso * DefProd.Prod_FactorAlt
                    Else
                        CantidadIng = CantidadIngreso
                    End If
                    DIFSTOCK = CantidadIng - documento.faltanteS
                    If (UnidadIngreso = DefProd.Prod_UnidadAlt) And (DefProd.Prod_FactorAlt <> 0) Then
                        DIFSTOCK = DIFSTOCK / DefProd.Prod_FactorAlt
                    End If
                    If DIFSTOCK < 0 Then
                        DIFSTOCK = 0
                    End If
                Else
                    CheckStockLine = True
                End If
                documento.ValidaFin = True
            Else
                CheckStockLine = True
            End If

        End Function
#End Region

        '===================================================================================
        Public Function BuscarUbicacion(Bodega As String, Producto As String) As String
            Dim idxubic As Double
            Dim x As ElvavelUbicacionesBodega

            ' Lookup runs when a location document type is configured or parameters are per
            ' warehouse; otherwise the result is "".
            If Not (ParamGeneral.TipoDoctoUbic = "") Or ParamGeneral.ParamXBodega Then
                ' Takes the Correlativo of the first entry for this warehouse; idxubic stays 0
                ' when none matches.
                For Each x In Documento.DbTipoDocto.UbicacionesBodega
                    If Bodega = x.Bodega Then
                        idxubic = x.Correlativo
                        Exit For
                    End If
                Next

                ' The key has the form type/correlative/warehouse/product, e.g. "T/3/B01/P100". A
                ' missing key returns "" instead of raising.
                Dim KeyUbic As String = ParamGeneral.TipoDoctoUbic & "/" & idxubic & "/" & Bodega & "/" & Producto
                If Not Documento.DbTipoDocto.UbicacionesBodega.Contains(KeyUbic) Then
                    BuscarUbicacion = ""
                Else
                    BuscarUbicacion = Documento.DbTipoDocto.UbicacionesBodega.Item(KeyUbic).ubicacion
                End If

            Else
                BuscarUbicacion = ""
            End If
        End Function
        '===================================================================================
        Public Function ValidarUbicacion(ByVal Bodega As String, ByVal Ubicacion As String) As Boolean
            ' A failed check shows a modal critical message titled with the application name
            ' before returning False. Callers need not report it again, and the check must not run
            ' where no UI is available.
            Dim daDocs As New zennoTec.elvavelPOSDA_Documentos
            daDocs.Documento = Documento
            If daDocs.ValidaUbicacion(Ubicacion, Bodega) Then
                ValidarUbicacion = True
            Else
                MsgBox("Ubicación no existe", MsgBoxStyle.Critical, Documento.NombreAPP)
                ValidarUbicacion = False
            End If

        End Function
        Public Function LisPrecioObtieneTramo(producto As String, idListaPrecio As Integer, _
                                            RecetaTramo As String, CantReal As Double, PrecioLP As Double, _
                                            sFechaVigenciaLp As DateTime) As Double

            ' Delegates the whole tier calculation to the data-access layer, bound to this line's
            ' Documento, and returns its value unchanged.
            Dim daDocs As New zennoTec.elvavelPOSDA_Documentos
            daDocs.Documento = Documento
            Return daDocs.LisPrecioObtieneTramo(producto, idListaPrecio, RecetaTramo, CantReal, PrecioLP, sFechaVigenciaLp)

        End Function


    End Class
End Namespace
