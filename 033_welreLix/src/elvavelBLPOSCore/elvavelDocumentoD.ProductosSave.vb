' Validates and prepares one document line before it is saved, and reports whether the line is
' blank or has changed since its last snapshot. ValidaProductosSave checks the line's columns and
' required auxiliaries, then fills its defaults from the parent document: dates, warehouse, cost
' centre, inventory factors and cost. Finally it derives the Vigente status. SysProductosNull and
' SysProductosModif read the same fields; the second compares them with the Save_ snapshot values.
' Option Compare Text makes every string comparison here case-insensitive, including the Select
' Case labels and the snapshot comparisons.
Option Compare Text

Imports brimeMex.brimeMex
Imports ElvavelGeneral.elvavelGeneral
Imports ElvavelGeneral.elvavelExt
Imports zennoTec

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumentoD
    Implements IDocumentoD
 
#Region "Datatable Funciones"
    ''' <summary>
    ''' Returns True only after every check passes and the line has been normalized. Any failed
    ''' check returns False, either by jumping to Fallo or by returning directly, and it may already
    ''' have shown a message box. Steps that run before a later check fails stay applied; for
    ''' example, Update_Valores has run and Paridad is already set before a missing Serie stops the
    ''' save.
    ''' </summary>
    Public Function ValidaProductosSave(producto As elvavelDocumentoD, documento As elvavelDocumento) As Boolean
        Dim i As Integer
        ' The first column that Valida_Col rejects jumps to Fallo, so the columns after it are not
        ' checked on that call.
        If Me.Valida_Col(False, "PrecioIngreso", Me.PrecioIngreso, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "CantidadIngreso", Me.CantidadIngreso, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Bodega", Me.Bodega, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Ubicacion", Me.Ubicacion, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "FechaVcto", Me.FechaVcto, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "FechaEntrega", Me.FechaEntrega, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis1", Me.Analisis1, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis2", Me.Analisis2, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis3", Me.Analisis3, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis4", Me.Analisis4, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis5", Me.Analisis5, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis6", Me.Analisis6, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis7", Me.Analisis7, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis8", Me.Analisis8, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis9", Me.Analisis9, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis10", Me.Analisis10, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis11", Me.Analisis11, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis12", Me.Analisis12, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis13", Me.Analisis13, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis14", Me.Analisis14, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis15", Me.Analisis15, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis16", Me.Analisis16, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis17", Me.Analisis17, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis18", Me.Analisis18, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis19", Me.Analisis19, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis20", Me.Analisis20, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis21", Me.Analisis21, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis22", Me.Analisis22, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis23", Me.Analisis23, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis24", Me.Analisis24, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis25", Me.Analisis25, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis26", Me.Analisis26, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis27", Me.Analisis27, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis28", Me.Analisis28, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis29", Me.Analisis29, True) = False Then GoTo Fallo
        If Me.Valida_Col(False, "Analisis30", Me.Analisis30, True) = False Then GoTo Fallo
        ' Only document types with accounting auxiliaries check the 20 auxiliary slots. A product
        ' setting of 2 in slot i makes Aux_Valor(i) required. The message takes its title from
        ' TabcodContab under key "C" & i; for example, slot 7 uses "C7".
        If documento.CurTipoDocto.IsAuxContab Then
            For i = 1 To 20
                If Me.DefProd.Prod_Aux(i) = 2 And Len(Me.Aux_Valor(i)) = 0 Then
                    MsgBox("Debe ingresar auxiliar " & ParamGeneral.TabcodContab.Item("C" & CStr(i))!titulo, _
                           MsgBoxStyle.Exclamation, documento.NombreAPP)
                    GoTo Fallo
                End If
            Next
        End If
        ' This runs only once every column and auxiliary check has passed, and before any defaults
        ' are filled from the document.
        Me.Update_Valores()
        ' A zero parity is replaced by 1 on the document object itself, so every line validated
        ' afterwards sees 1.
        If documento.Paridad = 0 Then documento.Paridad = 1.0#
        Me.FactorInventario = documento.CurTipoDocto.FactorInventario
        Me.FactorInvProyectado = documento.CurTipoDocto.FactorInvProyectado
        If Me.CentroCosto = "" Then Me.CentroCosto = documento.CentroCosto
        ' Serie is required only when all three hold: the line has none, the document type asks
        ' for series, and the product uses series. And does not short-circuit, so every operand is
        ' evaluated.
        If Me.Serie = "" And documento.CurTipoDocto.ProdSerie And Me.DefProd.Prod_Serie Then
            MsgBox("Debe ingresar número de Serie", vbExclamation + vbOKOnly, "Ingreso de Movimientos de venta")
            Return False
        End If
        If Me.Lote = "" And documento.CurTipoDocto.ProdLote And Me.DefProd.Prod_Lote Then
            MsgBox("Debe ingresar número de Lote", vbExclamation + vbOKOnly, "Ingreso de Movimientos de venta")
            Return False
        End If
        ' A FechaEntrega equal to this midnight value counts as unset and takes the document date.
        If Me.FechaEntrega = CDate("#12:00:00 AM#") Then Me.FechaEntrega = documento.Fecha
        ' This writes into the product definition. A zero list price therefore becomes the sale
        ' price for every later reader of DefProd, not just for this line.
        If Me.DefProd.Prod_PrecioListaP = 0 Then Me.DefProd.Prod_PrecioListaP = Me.DefProd.Prod_PrecioVenta
        With documento.CurTipoDocto
            ' Chooses the cost source from the document type's CalculoCosto setting. Because
            ' comparison is case-insensitive, "precio" also matches the Precio label. Any unlisted
            ' value falls back to standard cost.
            Select Case .CalculoCosto
                Case "Precio"
                    producto.Costo = producto.PrecioAjustado
                Case "Documento"
                    ' With no origin document, the line takes standard cost. With an origin,
                    ' standard cost applies only when the origin's class differs from OrigenCosto;
                    ' otherwise Costo keeps the value it already had.
                    If CorrelativoOrigen = 0 Then
                        Me.Costo = producto.DefProd.Prod_CostoEstandar
                    Else
                        If documento.Get_ClaseDocto(Me.TipodoctoOrigen) <> .OrigenCosto Then Me.Costo = producto.DefProd.Prod_CostoEstandar
                    End If
                Case "Costeo"
                    Me.Costo = producto.DefProd.Prod_Costo
                Case Else
                    Me.Costo = producto.DefProd.Prod_CostoEstandar
            End Select
        End With
        producto.Fecha = documento.Fecha
        Me.Fecha = documento.Fecha
        ' An empty warehouse takes the document's. A filled one survives only if the document type
        ' allows per-line warehouses. For example, document "B1", line "B2" and ProdBodega False
        ' gives "B1".
        If Me.Bodega = "" Then
            Me.Bodega = documento.Bodega
        Else
            If Not documento.CurTipoDocto.ProdBodega And Not documento.Bodega = Me.Bodega Then Me.Bodega = documento.Bodega
        End If
        Me.FactorInventario = documento.CurTipoDocto.FactorInventario
        Me.FactorInvProyectado = documento.CurTipoDocto.FactorInvProyectado
        ' When the document type uses cost centres but not per-line ones, a line cost centre that
        ' differs from the document's is replaced by the document's. IIf evaluates both branches
        ' before choosing. An empty centre is filled on the next line.
        If Me.CentroCosto <> "" And Not documento.CurTipoDocto.ProdCentroCosto And documento.CurTipoDocto.CentroCosto Then
            Me.CentroCosto = CStr(IIf(Me.CentroCosto <> "" And Me.CentroCosto <> documento.CentroCosto, documento.CentroCosto, Me.CentroCosto))
        End If
        If Me.CentroCosto = "" Then Me.CentroCosto = documento.CentroCosto
        ' Vigente is set in this order. An "A" vigencia is copied as "A". An unapproved document
        ' gives "P". Otherwise the line gets "S" when its amount is zero or exceeds the assigned
        ' amount, and "N" when it does not. The amount is total against MontoAsignado for
        ' simple-detail types, and Cantidad against CantidadAsignada for the rest. For example,
        ' Cantidad 12 with 10 assigned gives "S", and 10 with 10 gives "N".
        If documento.Vigencia = "A" Then
            Me.Vigente = "A"
        ElseIf documento.Aprobacion <> "S" Then
            Me.Vigente = "P"
        Else
            If documento.CurTipoDocto.DetalleSimple Then
                Me.Vigente = IIf(Me.total = 0 Or Me.total > Me.MontoAsignado, "S", "N").ToString()
            Else
                Me.Vigente = IIf(Me.Cantidad = 0 Or Me.Cantidad > Me.CantidadAsignada, "S", "N").ToString()
            End If
        End If
        Return True
' This label is reached only through GoTo. Since the function's return value was never assigned,
' the caller gets False.
Fallo:
    End Function

    ''' <summary>
    ''' True when every listed field holds its empty value: zero numbers, zero-length strings, and
    ''' FechaVcto equal to 01/01/1900. And does not short-circuit, so every property in the
    ''' expression is read. The setter discards its value, so the result is always recomputed from
    ''' the fields.
    ''' </summary>
    Public Property SysProductosNull() As Boolean Implements brimeMex.brimeMex.IDocumentoD.SysProductosNull
        Get
            Dim i As Integer
            SysProductosNull = (Me.Secuencia = 0 And Len(Me.producto) = 0 And Me.PrecioAjustado = 0 And Len(Me.UnidadIngreso) = 0 And Me.CantidadIngreso = 0 _
                                And Me.PrecioIngreso = 0 And Me.PorcentajeDR = 0 And Me.PorcentajeDR1 = 0 And Me.PorcentajeDR2 = 0 And Me.PorcentajeDR3 = 0 _
                                And Me.PorcentajeDR4 = 0 And Me.PorcentajeDR5 = 0 And Me.SubTotalIngreso = 0 And Me.ImpuestoIngreso = 0 _
                                And Me.NetoIngreso = 0 And Me.DRGlobalIngreso = 0 And Me.TotalIngreso = 0 And Len(Me.Serie) = 0 _
                                And Len(Me.Lote) = 0 And Me.FechaVcto = "01/01/1900" And Len(Me.CentroCosto) = 0 And Len(Me.TipodoctoOrigen) = 0 _
                                And Me.CorrelativoOrigen = 0 And Me.SecuenciaOrigen = 0 And Len(Me.Comentario) = 0 And Me.CantidadAsignada = 0 And Len(Me.Analisis1) = 0 _
                                And Len(Me.Analisis2) = 0 And Len(Me.Analisis3) = 0 And Len(Me.Analisis4) = 0 And Len(Me.Analisis5) = 0 And Len(Me.Analisis6) = 0 _
                                And Len(Me.Analisis7) = 0 And Len(Me.Analisis8) = 0 And Len(Me.Analisis9) = 0 And Len(Me.Analisis10) = 0 And Len(Me.Analisis11) = 0 _
                                And Len(Me.Analisis12) = 0 And Len(Me.Analisis13) = 0 And Len(Me.Analisis14) = 0 And Len(Me.Analisis15) = 0 And Len(Me.Analisis16) = 0 _
                                And Len(Me.Analisis17) = 0 And Len(Me.Analisis18) = 0 And Len(Me.Analisis19) = 0 And Len(Me.Analisis20) = 0 And Len(Me.Analisis21) = 0 _
                                And Len(Me.Analisis22) = 0 And Len(Me.Analisis23) = 0 And Len(Me.Analisis24) = 0 And Len(Me.Analisis25) = 0 And Len(Me.Analisis26) = 0 _
                                And Len(Me.Analisis27) = 0 And Len(Me.Analisis28) = 0 And Len(Me.Analisis29) = 0 And Len(Me.Analisis30) = 0 And Me.UniMedDynamic = 0 And Me.ProdAlias = "" And Len(Me.Ubicacion) = 0 And Len(Me.Bodega) = 0)
            ' For accounting-auxiliary document types, an otherwise blank line still counts as not
            ' null if any of the 20 Aux_Valor or Valor slots holds text.
            If SysProductosNull = True Then
                If Me.Documento.CurTipoDocto.IsAuxContab Then
                    For i = 1 To 20
                        If Len(Me.Aux_Valor(i)) <> 0 Or Len(Me.Valor(i)) <> 0 Then Return False
                    Next
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Holds whatever the SysProductosModif setter receives; the getter computes its result from
    ''' the snapshots instead of reading this field.
    ''' </summary>
    Private pSysProductosModif As Boolean
    ''' <summary>
    ''' True as soon as any tracked field differs from its Save_ snapshot. Fields left out of the
    ''' expression, such as CentroCosto, Comentario, Costo and ImpuestoIngreso, can change without
    ''' being reported. With Option Compare Text, a change only in letter case, such as "lote1" to
    ''' "LOTE1", is not a modification.
    ''' </summary>
    Public Property SysProductosModif() As Boolean Implements brimeMex.brimeMex.IDocumentoD.SysProductosModif
        Get
            Dim i As Integer
            SysProductosModif = (Me.producto <> Me.Save_Producto Or _
             Me.Linea <> Me.Save_Linea Or _
             Me.UnidadIngreso <> Me.Save_UnidadIngreso Or _
             Me.CantidadIngreso <> Me.Save_CantidadIngreso Or _
             Me.PrecioIngreso <> Me.Save_PrecioIngreso Or _
             Me.PorcentajeDR <> Me.Save_PorcentajeDR Or _
             Me.Save_PorcentajeDR1 <> Me.PorcentajeDR1 Or _
             Me.Save_PorcentajeDR2 <> Me.PorcentajeDR2 Or _
             Me.Save_PorcentajeDR3 <> Me.PorcentajeDR3 Or _
             Me.Save_PorcentajeDR4 <> Me.PorcentajeDR4 Or _
             Me.Save_PorcentajeDR5 <> Me.PorcentajeDR5 Or _
             Me.SubTotalIngreso <> Me.Save_SubTotalIngreso Or _
             Me.NetoIngreso <> Me.Save_NetoIngreso Or _
             Me.TotalIngreso <> Me.Save_TotalIngreso Or _
             Me.Serie <> Me.Save_Serie Or _
             Me.Lote <> Me.Save_Lote Or _
             Me.Vigente <> Me.Save_vigente Or _
             Me.Save_fechaentrega <> Me.FechaEntrega Or _
             Me.Save_Bodega <> Me.Bodega Or _
             Me.Save_Ubicacion <> Me.Ubicacion Or _
             Me.Save_FechaVcto <> Me.FechaVcto Or _
             Me.save_Analisis1 <> Me.Analisis1 Or _
             Me.save_Analisis2 <> Me.Analisis2 Or _
             Me.save_Analisis3 <> Me.Analisis3 Or _
             Me.save_Analisis4 <> Me.Analisis4 Or _
             Me.save_Analisis5 <> Me.Analisis5 Or _
             Me.save_Analisis6 <> Me.Analisis6 Or _
             Me.save_Analisis7 <> Me.Analisis7 Or _
             Me.save_Analisis8 <> Me.Analisis8 Or _
             Me.save_Analisis9 <> Me.Analisis9 Or _
             Me.save_Analisis10 <> Me.Analisis10 Or _
             Me.save_Analisis11 <> Me.Analisis11 Or _
             Me.save_Analisis12 <> Me.Analisis12 Or _
             Me.save_Analisis13 <> Me.Analisis13 Or _
             Me.save_Analisis14 <> Me.Analisis14 Or _
             Me.save_Analisis15 <> Me.Analisis15 Or _
             Me.save_Analisis16 <> Me.Analisis16 Or _
             Me.save_Analisis17 <> Me.Analisis17 Or _
             Me.save_Analisis18 <> Me.Analisis18 Or _
             Me.save_Analisis19 <> Me.Analisis19 Or _
             Me.save_Analisis20 <> Me.Analisis20 Or _
             Me.save_Analisis21 <> Me.Analisis21 Or _
             Me.save_Analisis22 <> Me.Analisis22 Or _
             Me.save_Analisis23 <> Me.Analisis23 Or _
             Me.save_Analisis24 <> Me.Analisis24 Or _
             Me.save_Analisis25 <> Me.Analisis25 Or _
             Me.save_Analisis26 <> Me.Analisis26 Or _
             Me.save_Analisis27 <> Me.Analisis27 Or _
             Me.save_Analisis28 <> Me.Analisis28 Or _
             Me.save_Analisis29 <> Me.Analisis29 Or _
             Me.save_Analisis30 <> Me.Analisis30)
            ' The auxiliary slots are checked only when no tracked field has changed. The first
            ' slot whose Aux_Valor or Valor differs from its snapshot returns True. If none
            ' differs, the result stays False.
            If SysProductosModif = False Then
                If Me.Documento.CurTipoDocto.IsAuxContab Then
                    For i = 1 To 20
                        If Me.save_Aux_Valor(i) <> Me.Aux_Valor(i) Or _
                            Me.save_Valor(i) <> Me.Valor(i) Then Return True
                    Next
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            pSysProductosModif = Value
        End Set
    End Property

#End Region

End Class
End Namespace
