Option Compare Text
#Region "Imports"

Imports ElvavelGeneral

Imports brimeMex
Imports brimeMex.brimeMex
Imports zennoTec.zennoTec
Imports elvavelBLComercialCore.elvavelBLComercialSoftCU
Imports talvoTra.elvavelBLPOSSoft

#End Region

Namespace elvavelBLPOSCore




#Region "elvavelDocumentoD"
    ' Clase que maneja los detalles de venta
    Partial Public Class elvavelDocumentoD
        Implements brimeMex.brimeMex.IDocumentoD


#Region "Variables"

        ' Property de Columna: Impuesto. Valor del Impuesto para cada item
        ' Property de Columna: Neto. Valor Neto (Unitario*Cantidad) de Items, con Descuentos y sin Impuestos
        ' Property de Columna: PorcentajeDR. Porcentaje de Descuentos-Recargos Item
        ' Property de Columna: PorcentajeDR1. Porcentaje de Descuentos-Recargos Item 1
        ' Property de Columna: PorcentajeDR2. Porcentaje de Descuentos-Recargos Item 2
        ' Property de Columna: PorcentajeDR3. Porcentaje de Descuentos-Recargos Item 3
        ' Property de Columna: PorcentajeDR4. Porcentaje de Descuentos-Recargos Item 4 (No se usa)
        ' Property de Columna: DRGlobalIngreso. Descuentos-Recargos Global (Dcto/Rcgo Cabecera repartido proporcionalmente a items que no se tocan por el mismo Dcto/Rcgo)
        ' Property de Columna: DRGlobal5Ingreso. Descuentos-Recargos Global Porcentual 5)
        ' Property de Columna: ImpuestoBimoneda. Valor del Impuesto Bimoneda para cada item
        ' Property de Columna: NetoBimoneda. Valor Neto Bimoneda (Unitario*Cantidad) de Items con Descto y con impuestos
        ' Property de Columna: DRGlobalBimoneda. Descuentos-Recargos Monetario Global Bimoneda ($/US$)
        ' Property de Columna: Lote. Alfanumérico que complementa el código de un item de inventario para implementar el control por Lote
        ' Property de Columna: Fecha Vencimiento. Fecha de Vencimiento del Lote. Borrar, se ocupan de RaltaRen
        ' Property de Columna: Fecha Entrega. Fecha de Entrega Item con Fecha de Entrega
        ' Property de Columna: Numero Origen. Número de documento Origen de ingreso de Activo
        ' Property de Columna: Linea Origen. Linea de documento Origen de ingreso de Activo
        ' Property de Columna: LoteOrigen. Alfanumérico que complementa el código de un item de inventario para implementar el control por Lote
        ' Property de Columna: Fecha Vcto Origen. Fecha de Vencimiento del Lote. Borrar, se ocupan de RaltaRen
        'Factor de control de inventario
        'Factor de control de inventario proyectado
        'Fecha
        'Factor de Control de Inventario
#End Region




#Region "Property Columnas"



        Public Property DRGlobalBimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobalBimoneda
            ' Descuentos-Recargos Monetario Global Bimoneda ($/US$)
            Get
                Return pDRGlobalBimoneda
            End Get
            Set(ByVal vDRGlobalBimoneda As Double)
                pDRGlobalBimoneda = vDRGlobalBimoneda
            End Set
        End Property

        Public Property DRGlobalIngreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobalIngreso
            ' Descuentos-Recargos Global de Items por efecto de los Dsctos/SubTotales y Dsctos/Rcgos
            Get
                Return pDRGlobalIngreso
            End Get
            Set(ByVal vDRGlobalIngreso As Double)
                pDRGlobalIngreso = vDRGlobalIngreso
            End Set
        End Property
        Public Property FactorInventario() As Long Implements brimeMex.brimeMex.IDocumentoD.FactorInventario
            Get
                Return pFactorInventario
            End Get
            Set(ByVal value As Long)
                pFactorInventario = value
            End Set
        End Property
        Public Property FactorInvProyectado() As Long Implements brimeMex.brimeMex.IDocumentoD.FactorInvProyectado
            Get
                Return pFactorInvProyectado
            End Get
            Set(ByVal value As Long)
                pFactorInvProyectado = value
            End Set
        End Property

        Public Property FactorOrigen() As Integer Implements IDocumentoD.FactorOrigen
            'Factor de Control de Inventario
            Get
                Return pFactorOrigen
            End Get
            Set(ByVal FactorOrigen As Integer)
                pFactorOrigen = FactorOrigen
            End Set
        End Property

        Public Property Fecha() As Date Implements IDocumentoD.Fecha
            'Fecha
            Get
                Return pFecha
            End Get
            Set(ByVal Fecha As Date)
                pFecha = Fecha
            End Set
        End Property
        Public Property FechaEntrega() As Date Implements brimeMex.brimeMex.IDocumentoD.FechaEntrega
            ' Fecha Entrega
            Get
                Return pFechaEntrega
            End Get
            Set(ByVal vFechaEntrega As Date)
                ' During a recalculation the date is stored without checks. Otherwise a value
                ' Valida_Col rejects is dropped and the previous date is kept.
                If swValidaProd Then
                    pFechaEntrega = vFechaEntrega
                    Return
                End If

                If Not Valida_Col(False, "FechaEntrega", vFechaEntrega, False) Then Return
                pFechaEntrega = vFechaEntrega

            End Set
        End Property
        Public Property FechaVctorigenD() As Date Implements IDocumentoD.FechaVctorigenD
            Get
                Return pFechaVctorigenD
            End Get
            Set(ByVal FechaVctorigenD As Date)
                pFechaVctorigenD = FechaVctorigenD
            End Set
        End Property

        Public Property FechaOrigen() As Date Implements IDocumentoD.FechaOrigen
            'Fecha de Documento OV asociado a una línea de LC
            Get
                Return pFechaOrigen
            End Get
            Set(ByVal FechaOrigen As Date)
                pFechaOrigen = FechaOrigen
            End Set
        End Property

        Public Property FechaVcto() As Date Implements IDocumentoD.FechaVcto
            ' Fecha de Vencimiento del Lote. Borrar
            Get
                Return pFechaVcto
            End Get
            Set(ByVal vFechaVcto As Date)
                ' During a recalculation the date is stored without checks. Otherwise a value
                ' Valida_Col rejects is dropped and the previous date is kept.
                If swValidaProd Then
                    pFechaVcto = vFechaVcto
                    Return
                End If

                If Not Valida_Col(False, "FechaVcto", vFechaVcto, True) Then Return
                pFechaVcto = vFechaVcto
            End Set
        End Property

        Public Property FechaVctoOrigen() As Date Implements IDocumentoD.FechaVctoOrigen
            'Fecha de Vencimiento(ItemOrigen)
            Get
                Return pFechaVctoOrigen
            End Get
            Set(ByVal FechaVctoOrigen As Date)
                pFechaVctoOrigen = FechaVctoOrigen
            End Set
        End Property
        Public Property Impuesto() As Double Implements brimeMex.brimeMex.IDocumentoD.Impuesto
            ' Valor del Impuesto para cada item
            Get
                Return pImpuesto
            End Get
            Set(ByVal vImpuesto As Double)
                pImpuesto = vImpuesto
            End Set
        End Property

        Public Property ImpuestoBimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.ImpuestoBimoneda
            ' Valor del Impuesto Bimoneda para cada item
            Get
                Return pImpuestoBimoneda
            End Get
            Set(ByVal vImpuestoBimoneda As Double)
                pImpuestoBimoneda = vImpuestoBimoneda
            End Set
        End Property

        Public Property LineaOrigen() As Long Implements IDocumentoD.LineaOrigen
            'Linea de documento Origen de ingreso de Activo
            Get
                Return pLineaOrigen
            End Get
            Set(ByVal LineaOrigen As Long)
                pLineaOrigen = LineaOrigen
            End Set
        End Property

        Public Property Lote() As String Implements brimeMex.brimeMex.IDocumentoD.Lote
            ' Alfanumérico que complementa el código de un item de inventario para implementar el control por Lote
            Get
                Return pLote
            End Get
            Set(ByVal vLote As String)
                ' Lote has no swValidaProd bypass, so it is validated even when written during a
                ' recalculation. A rejected value leaves the previous lot.
                If Not Valida_Col(False, "Lote", vLote, False) Then Return

                pLote = vLote
            End Set
        End Property
        Public Property LoteOrigen() As String Implements IDocumentoD.LoteOrigen
            'Número de Lote (Item Origen)
            Get
                Return pLoteOrigen
            End Get
            Set(ByVal LoteOrigen As String)
                pLoteOrigen = LoteOrigen
            End Set
        End Property

        ''' <summary>
        ''' Setting Neto stores the value only; it does not recalculate the line.
        ''' </summary>
        Public Property Neto() As Double Implements brimeMex.brimeMex.IDocumentoD.Neto
            ' Valor Neto (Unitario*Cantidad) de Items, con Descuentos y sin Impuestos
            Get
                Return pNeto
            End Get
            Set(ByVal vNeto As Double)
                pNeto = vNeto
            End Set
        End Property

        Public Property NetoBimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.NetoBimoneda
            'Valor Neto Bimoneda (Unitario*Cantidad) de Items con Descto y con impuestos
            Get
                Return pNetoBimoneda
            End Get
            Set(ByVal vNetoBimoneda As Double)
                pNetoBimoneda = vNetoBimoneda
            End Set
        End Property

        Public Property NumeroOrigen() As String Implements IDocumentoD.NumeroOrigen
            'Número de documento Origen de ingreso de Activo
            Get
                Return pNumeroOrigen
            End Get
            Set(ByVal NumeroOrigen As String)
                pNumeroOrigen = NumeroOrigen
            End Set
        End Property

        ''' <summary>
        ''' Unlike PorcentajeDR1 to PorcentajeDR3, this setter stores the value without validation
        ''' or recalculation.
        ''' </summary>
        Public Property PorcentajeDR() As Double Implements brimeMex.brimeMex.IDocumentoD.PorcentajeDR
            ' Porcentaje de Descuentos-Recargos Item
            Get
                Return pPorcentajeDR
            End Get
            Set(ByVal vPorcentajeDR As Double)
                pPorcentajeDR = vPorcentajeDR
            End Set
        End Property

        Public Property PorcentajeDR1() As Double Implements brimeMex.brimeMex.IDocumentoD.PorcentajeDR1
            ' Porcentaje de Descuentos-Recargos Item 1
            Get
                Return pPorcentajeDR1
            End Get
            Set(ByVal vPorcentajeDR1 As Double)
                ' ValR is Object, so the comparisons and Math.Abs calls below are late-bound on
                ' whatever type Text2Vb puts in it.
                Dim ValR As Object
                Dim pG As New ElvavelParamGenerales

                ' While swValidaProd is set, the value is stored as is, with no parsing, range,
                ' limit or fiscal check and no recalculation. This is the path taken when values
                ' are written back during Calc_Update.
                If swValidaProd Then
                    pPorcentajeDR1 = vPorcentajeDR1
                    Return
                End If

                ' When Text2Vb returns False, the entry is rejected with a message and the
                ' previous percentage stays.
                If Not pG.Text2Vb(vPorcentajeDR1, 5, ValR, 2) Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                ' The accepted range after parsing is above -101 and up to 999 inclusive. For
                ' example, -100.5 and 999 pass, while -101 and 999.01 are rejected and the stored
                ' percentage keeps its old value.
                If ValR <= -101 Or ValR > 999 Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                Dim swHIncial As Boolean

                With DefProd

                    ' swHIncial is true when any of the five per-slot limits is nonzero. In that
                    ' case each slot is checked only against its own limit (DR1 against
                    ' Prod_LPMaxDesc1). Otherwise only the general Prod_LPMaxDesc is consulted.
                    swHIncial = Not .Prod_LPMaxDesc1 = 0 Or _
                    Not .Prod_LPMaxDesc2 = 0 Or _
                    Not .Prod_LPMaxDesc3 = 0 Or _
                    Not .Prod_LPMaxDesc4 = 0 Or _
                    Not .Prod_LPMaxDesc5 = 0

                    ' A Valida_Col failure is the only rejection that clears the slot: the
                    ' percentage becomes 0 and the line is recalculated. The other rejections
                    ' below only show a message and leave the previous value and totals untouched.
                    If Not Valida_Col(swHIncial, "PorcentajeDR1", ValR, False) Then
                        pPorcentajeDR1 = 0
                        swValidaProd = True
                        Calc_Update(Detalle, Me.Documento, calc, True)
                        swValidaProd = False
                        Return
                    End If


                    ' A slot limit of 0 matches none of the three branches. That slot then takes
                    ' any in-range value, even while another slot has a limit.
                    If swHIncial Then

                        ' Sign convention: a negative value is a discount and a positive one a
                        ' surcharge. A negative limit caps the size of the discount: a limit of
                        ' -40 accepts -40 and -25 but rejects -45.
                        If .Prod_LPMaxDesc1 < 0 And ValR < 0 And Math.Abs(ValR) > Math.Abs(.Prod_LPMaxDesc1) Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc1 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ' A positive limit caps the surcharge: a limit of 10 accepts 5 and 10 but
                        ' rejects 15.
                        ElseIf .Prod_LPMaxDesc1 > 0 And ValR > 0 And ValR > .Prod_LPMaxDesc1 Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc1 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ' A positive limit also forbids any discount in this slot: a limit of 10
                        ' rejects -5.
                        ElseIf .Prod_LPMaxDesc1 > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If

                    End If

                    ' Error al definir Descuento Cero cuando no se tiene definido
                    ' permiso de Descuento. 22/06/2007
                    ' Se sacó,ValR < 0, debido a que se estaba permitiendo hacer recargos en 
                    ' un descuento ya definido. Ej: LP Max 40% y se permitía hacer 20%
                    If Not swHIncial Then
                        ' Without per-slot limits, the general limit only serves to forbid
                        ' discounts when it is positive. Surcharges pass, and so does any value
                        ' when the general limit is zero or negative.
                        If .Prod_LPMaxDesc > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If
                    End If

                End With

                ' This runs after the limit checks, so a surcharge the price list allows is still
                ' refused on a fiscal document. Zero and discounts pass. Documento and its
                ' CurTipoDocto must be set at this point.
                If ValR > 0 And Me.Documento.CurTipoDocto.IsFiscal Then
                    MsgBox("No puede realizar recargos en documento con impresión fiscal", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                ' The value is kept only after every check has passed. The recalculation follows
                ' at once so the line totals match it.
                pPorcentajeDR1 = vPorcentajeDR1
                ' PosicionPorcentaje is true only while this recalculation runs and is cleared
                ' right after it.
                PosicionPorcentaje = True

                ' Calc_Update runs with swValidaProd set. Any of these setters reached during the
                ' recalculation then stores its value directly, instead of validating again and
                ' starting another recalculation.
                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False
                PosicionPorcentaje = False
            End Set
        End Property

        Public Property PorcentajeDR2() As Double Implements brimeMex.brimeMex.IDocumentoD.PorcentajeDR2
            ' Porcentaje de Descuentos-Recargos Item 2
            Get
                Return pPorcentajeDR2
            End Get
            Set(ByVal vPorcentajeDR2 As Double)
                Dim ValR As Object
                Dim pG As New ElvavelParamGenerales

                ' Same rules and order as PorcentajeDR1, with the slot limit taken from
                ' Prod_LPMaxDesc2.
                If swValidaProd Then
                    pPorcentajeDR2 = vPorcentajeDR2
                    Return
                End If

                If Not pG.Text2Vb(vPorcentajeDR2, 5, ValR, 2) Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                If ValR <= -101 Or ValR > 999 Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                Dim swHIncial As Boolean

                With DefProd

                    swHIncial = Not .Prod_LPMaxDesc1 = 0 Or _
                    Not .Prod_LPMaxDesc2 = 0 Or _
                    Not .Prod_LPMaxDesc3 = 0 Or _
                    Not .Prod_LPMaxDesc4 = 0 Or _
                    Not .Prod_LPMaxDesc5 = 0

                    If Not Valida_Col(swHIncial, "PorcentajeDr2", ValR, False) Then
                        pPorcentajeDR2 = 0
                        swValidaProd = True
                        Calc_Update(Detalle, Documento, calc, True)
                        swValidaProd = False
                        Return
                    End If


                    If swHIncial Then
                        If .Prod_LPMaxDesc2 < 0 And ValR < 0 And Math.Abs(ValR) > Math.Abs(.Prod_LPMaxDesc2) Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc2 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ElseIf .Prod_LPMaxDesc2 > 0 And ValR > 0 And ValR > .Prod_LPMaxDesc2 Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc2 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ElseIf .Prod_LPMaxDesc2 > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If
                    End If

                    ' Error al definir Descuento Cero cuando no se tiene definido
                    ' permiso de Descuento. 22/06/2007
                    ' Se sacó,ValR < 0, debido a que se estaba permitiendo hacer recargos en 
                    ' un descuento ya definido. Ej: LP Max 40% y se permitía hacer 20%
                    If Not swHIncial Then
                        If .Prod_LPMaxDesc > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If
                    End If

                End With

                If ValR > 0 And Me.Documento.CurTipoDocto.IsFiscal Then
                    MsgBox("No puede realizar recargos en documento con impresión fiscal", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                pPorcentajeDR2 = vPorcentajeDR2
                PosicionPorcentaje = True

                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False

                PosicionPorcentaje = False
            End Set
        End Property

        Public Property PorcentajeDR3() As Double Implements brimeMex.brimeMex.IDocumentoD.PorcentajeDR3
            ' Porcentaje de Descuentos-Recargos Item 3
            Get
                Return pPorcentajeDR3
            End Get
            Set(ByVal vPorcentajeDR3 As Double)
                Dim ValR As Object
                Dim pG As New ElvavelParamGenerales

                ' Same rules and order as PorcentajeDR1, with the slot limit taken from
                ' Prod_LPMaxDesc3.
                If swValidaProd Then
                    pPorcentajeDR3 = vPorcentajeDR3
                    Return
                End If

                If Not pG.Text2Vb(vPorcentajeDR3, 5, ValR, 2) Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                If ValR <= -101 Or ValR > 999 Then
                    MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                Dim swHIncial As Boolean

                With DefProd

                    swHIncial = Not .Prod_LPMaxDesc1 = 0 Or _
                    Not .Prod_LPMaxDesc2 = 0 Or _
                    Not .Prod_LPMaxDesc3 = 0 Or _
                    Not .Prod_LPMaxDesc4 = 0 Or _
                    Not .Prod_LPMaxDesc5 = 0

                    If Not Valida_Col(swHIncial, "PorcentajeDr3", ValR, False) Then
                        pPorcentajeDR3 = 0
                        swValidaProd = True
                        Calc_Update(Detalle, Documento, calc, True)
                        swValidaProd = False
                        Return
                    End If


                    If swHIncial Then

                        If .Prod_LPMaxDesc3 < 0 And ValR < 0 And Math.Abs(ValR) > Math.Abs(.Prod_LPMaxDesc3) Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc3 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ElseIf .Prod_LPMaxDesc3 > 0 And ValR > 0 And ValR > .Prod_LPMaxDesc3 Then
                            MsgBox("% Descuento/Recargo No puede exceder el " & _
                                        .Prod_LPMaxDesc3 & " % ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return

                        ElseIf .Prod_LPMaxDesc3 > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If

                    End If

                    ' Error al definir Descuento Cero cuando no se tiene definido
                    ' permiso de Descuento. 22/06/2007
                    ' Se sacó,ValR < 0, debido a que se estaba permitiendo hacer recargos en 
                    ' un descuento ya definido. Ej: LP Max 40% y se permitía hacer 20%
                    If Not swHIncial Then
                        If .Prod_LPMaxDesc > 0 And ValR < 0 Then
                            MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                            Return
                        End If
                    End If

                End With


                If ValR > 0 And Me.Documento.CurTipoDocto.IsFiscal Then
                    MsgBox("No puede realizar recargos en documento con impresión fiscal", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    Return
                End If

                pPorcentajeDR3 = vPorcentajeDR3
                PosicionPorcentaje = True

                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False

                PosicionPorcentaje = False
            End Set
        End Property


#End Region

    End Class

#End Region


End Namespace
