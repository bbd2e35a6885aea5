' Trims the product-line quantities of a stock-consuming document so they do not exceed available
' stock, and exposes permission flags that gate reading, writing, deleting, voiding, approving,
' emitting and other actions. Both adjustment functions fetch stock figures for the lines in
' Productos and compute, per product, how far the requested quantity exceeds what is available.
' They take that excess off the listed lines in the order their indices appear, rewriting
' CantidadIngreso. Lines left at zero are collected by index and handed back through Eliminados
' for the caller to remove. The Sys* flags are recomputed on every read from CurTipoDocto
' settings, Lock_Level and the document's own state, and their setters store nothing.
Option Compare Text
Option Explicit On

Imports welreLix.elvavelBLComercialCore
Imports welreLix.elvavelBLComercialCore.elvavelCuentas
Imports welreLix.elvavelBLComercialCore.elvavelDocumentos
Imports welreLix.elvavelBLComercialCore.elvavelProductos
Imports welreLix.elvavelBLComercialCore.elvavelSeguridad
Imports welreLix.elvavelBLPOSCore.elvavelReportes
Imports System.Data.SqlClient

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento
    Implements brimeMex.brimeMex.IVigencia

    ''' <summary>
    ''' Returns True when at least one line in IdxFrom..IdxTo changed quantity. It exits with False
    ''' and changes nothing when the range is empty, when the document type does not consume stock
    ''' (FactorInventario plus FactorInvProyectado is zero or positive), when the user declines the
    ''' confirmation, or when Get_Stocks fails. Eliminados is replaced only if some lines reached
    ''' zero and either the user agreed to delete them or IsMsg is False. Modif is set True only
    ''' inside the message branch, after a change.
    ''' </summary>
    Public Function Ajuste_Stocks(ByRef Eliminados As Collection, ByRef Modif As Boolean, Optional ByVal IdxFrom As Long = 1, _
         Optional ByVal IdxTo As Long = -1, Optional ByVal IsMsg As Boolean = True) As Boolean
        'Eliminados: (ya existe, ref)
        'Modif     : (ya existe, ref)
        'IdxFrom   : (ya existe, optional)
        'IdxTo     : (ya existe, optional)
        Dim Res As Boolean
        Dim nMod As Long
        Dim resp As Boolean
        Dim msg As String
        Dim d As elvavelDocumentoD
        Dim StockComprometido As Double
        Dim Ctd As Double
        Dim i As Long
        Dim t1 As Integer
        Dim t2 As Integer

        'Obtiene stock , retorna false si no se pudo conectar 
        Dim acolect As Collection = New Collection
        Dim Delkeys As Collection = New Collection


        Try
            Modif = False
            ' An IdxTo of -1, or one beyond the line count, is clamped to the last line, so the
            ' default range of 1 to -1 covers the whole document.
            If IdxTo = -1 Or IdxTo > Productos.Count Then IdxTo = Productos.Count
            If IdxFrom > IdxTo Or (CurTipoDocto.FactorInventario + CurTipoDocto.FactorInvProyectado) >= 0 Then Exit Function
            If IsMsg Then
                If MsgBox("¿ Seguro de ajustar las cantidades al stock existente ?", vbQuestion + vbYesNo, NombreAPP) <> vbYes Then Exit Function
            End If
            If Not Get_Stocks(Me, acolect, False, Productos, True) Then Exit Function
            Dim EsUnaFila As Boolean
            ' When the type moves physical inventory, current and future physical stock also cap
            ' the available quantity, not only the projected figures.
            EsUnaFila = (CurTipoDocto.FactorInventario <> 0)

            ' Each element carries the requested total (cantidad), the stock figures and linea,
            ' the comma-separated indices of the document lines for that product. Available stock
            ' is the smallest of stockP and stockpfuturo, and also of stock and stockfuturo when
            ' EsUnaFila.
            For Each itx In acolect
                Dim stk As Double
                stk = itx.stockP
                If stk > itx.stockpfuturo Then stk = itx.stockpfuturo
                If EsUnaFila And stk > itx.stock Then stk = itx.stock
                If EsUnaFila And stk > itx.stockfuturo Then stk = itx.stockfuturo
                Dim pDif As Double
                pDif = itx.cantidad - stk
                Ctd = 0
                If pDif > 0 Then
                    Dim acol() As String
                    ' The comma is prefixed so element 0 is empty and the real indices start at
                    ' element 1, matching the loop's lower bound.
                    acol = Split("," & itx.linea, ",")
                    Dim i1 As Boolean
                    i1 = False
                    For i = 1 To UBound(acol)
                        Dim j As Long
                        j = Val(acol(i))
                        d = Productos(j)
                        If j >= IdxFrom And j <= IdxTo And d.Cantidad > 0 Then
                            Dim pctd As Double
                            Dim pNueva As Double
                            pctd = d.Cantidad
                            pNueva = IIf(pctd > pDif, pctd - pDif, 0)
                            ' pNueva is in base units. When the line was entered in the product's
                            ' alternate unit, it is divided by the factor and rounded to that
                            ' unit's decimals before being written.
                            If d.UnidadIngreso = d.DefProd.Prod_UnidadAlt And d.DefProd.Prod_FactorAlt <> 0 Then
                                pNueva = Math.Round(pNueva / d.DefProd.Prod_FactorAlt, d.DefProd.Prod_DecimalesAlt)
                            End If
                            d.CantidadIngreso = Format(pNueva, "")

                            ' The amount removed is measured by rereading d.Cantidad after the
                            ' assignment, so any rounding from the alternate-unit conversion is
                            ' reflected in the remaining pDif and in nMod.
                            pDif = pDif - (pctd - d.Cantidad)
                            Ctd = Ctd + (pctd - d.Cantidad)
                            If d.Cantidad <> pctd Then nMod = nMod + 1
                            ' Keys are "K" plus the line index, and each stored value is the index
                            ' of a line that reached zero.
                            If d.Cantidad = 0 Then Delkeys.Add(j, "K" + Format(j))
                            If pDif <= 0 Then Exit For
                        End If
                    Next
                    If i1 And pDif > 0 Then msg = "Algunas no se modificaron por estar bloqueadas"
                End If
            Next
            Res = nMod > 0
            If IsMsg Then
                If Len(msg) > 0 Then
                    msg = vbCrLf & vbCrLf & msg
                End If
                If nMod = 0 Then
                    MsgBox("No se modificaron filas" & msg, vbInformation, NombreAPP)
                Else
                    If Delkeys.Count = 0 Then
                        MsgBox("Se modificaron " & Format(nMod) & " filas" & msg, vbInformation)
                        Modif = True
                    Else
                        Dim msg1 As String
                        Modif = True
                        msg1 = "Se modificaron " & Format(nMod) & " filas" & vbCrLf & vbCrLf & _
                                    "A " & Format(Delkeys.Count) & _
                                    " filas se les asignó cantidad cero" & vbCrLf & "¿ Desea eliminarlas ?"
                        ' vbDefaultButton2 makes No the default, so pressing Enter keeps the
                        ' zeroed lines.
                        resp = (MsgBox(msg1, vbQuestion + vbDefaultButton2 + vbYesNo, NombreAPP) = vbYes)
                    End If
                End If
            End If
            ' Without messages, zeroed lines are returned for deletion without asking; with
            ' messages, they are returned only after a Yes.
            If Delkeys.Count > 0 And (resp Or Not IsMsg) Then
                Eliminados = Delkeys
            End If
            Ajuste_Stocks = nMod > 0
        Catch ex As Exception
            ' Quantities rewritten before the error stay changed, and the return value reflects
            ' the lines modified up to that point.
            MsgBox("Error al ajustar stock" & vbCrLf & ex.Message & " - " & Err.Description, MsgBoxStyle.Critical, NombreAPP)
            Ajuste_Stocks = nMod > 0
        End Try

    End Function
    ''' <summary>
    ''' Performs the same trimming as Ajuste_Stocks, but Get_StocksIng returns each product as a
    ''' two-dimensional array. Its first index is an IStock_Case field and its second is one dated
    ''' stock entry, and each entry t1 is trimmed separately.
    ''' </summary>
    Public Function Ajuste_StocksIng(ByRef Eliminados As Collection, ByRef Modif As Boolean, Optional ByVal IdxFrom As Long = 1, _
             Optional ByVal IdxTo As Long = -1, Optional ByVal IsMsg As Boolean = True) As Boolean
        'Eliminados: (ya existe, ref)
        'Modif     : (ya existe, ref)
        'IdxFrom   : (ya existe, optional)
        'IdxTo     : (ya existe, optional)
        Dim Res As Boolean
        Dim nMod As Long
        Dim resp As Boolean
        Dim msg As String
        Dim d As elvavelDocumentoD
        Dim StockComprometido As Double
        Dim Ctd As Double
        Dim i As Long
        Dim t1 As Integer
        Dim t2 As Integer

        'Obtiene stock , retorna false si no se pudo conectar 
        Dim acolect As Collection = New Collection
        Dim Delkeys As Collection = New Collection


        Try
            Modif = False
            If IdxTo = -1 Or IdxTo > Productos.Count Then IdxTo = Productos.Count
            If IdxFrom > IdxTo Or (CurTipoDocto.FactorInventario + CurTipoDocto.FactorInvProyectado) >= 0 Then Exit Function
            If IsMsg Then
                If MsgBox("¿ Seguro de ajustar las cantidades al stock existente ?", vbQuestion + vbYesNo, NombreAPP) <> vbYes Then Exit Function
            End If
            If Not Get_StocksIng(Me, acolect, False, Productos, True) Then Exit Function
            Dim EsUnaFila As Boolean
            EsUnaFila = (CurTipoDocto.FactorInventario <> 0)

            For Each itx In acolect
                ' Entries are processed in column order, and reductions made for one entry carry
                ' into later-dated entries through the adjustment below.
                For t1 = 0 To UBound(itx, 2)
                    Dim stk As Double
                    stk = itx(IStock_Case.istock_stockP, t1)
                    If stk > itx(IStock_Case.iStock_StockPF, t1) Then stk = itx(IStock_Case.iStock_StockPF, t1)
                    If EsUnaFila And stk > itx(IStock_Case.istock_stock, t1) Then stk = itx(IStock_Case.istock_stock, t1)
                    If EsUnaFila And stk > itx(IStock_Case.iStock_StockF, t1) Then stk = itx(IStock_Case.iStock_StockF, t1)
                    Dim pDif As Double
                    pDif = itx(IStock_Case.istock_ctdad, t1) - stk
                    Ctd = 0
                    If pDif > 0 Then
                        Dim acol() As String
                        acol = Split("," & itx(IStock_Case.istock_linea, t1), ",")
                        Dim i1 As Boolean
                        i1 = False
                        For i = 1 To UBound(acol)
                            Dim j As Long
                            j = Val(acol(i))
                            d = Productos(j)
                            If j >= IdxFrom And j <= IdxTo And d.Cantidad > 0 Then
                                Dim pctd As Double
                                Dim pNueva As Double
                                pctd = d.Cantidad
                                pNueva = IIf(pctd > pDif, pctd - pDif, 0)
                                If d.UnidadIngreso = d.DefProd.Prod_UnidadAlt And d.DefProd.Prod_FactorAlt <> 0 Then
                                    pNueva = Math.Round(pNueva / d.DefProd.Prod_FactorAlt, d.DefProd.Prod_DecimalesAlt)
                                End If
                                d.CantidadIngreso = Format(pNueva, "")

                                pDif = pDif - (pctd - d.Cantidad)
                                Ctd = Ctd + (pctd - d.Cantidad)
                                If d.Cantidad <> pctd Then nMod = nMod + 1
                                If d.Cantidad = 0 Then Delkeys.Add(j, "K" + Format(j))
                                If pDif <= 0 Then Exit For
                            End If
                        Next
                        If i1 And pDif > 0 Then msg = "Algunas no se modificaron por estar bloqueadas"
                        If Ctd > 0 Then
                            ' se restablecen las reservas a stock más reciente previo
                            For t2 = t1 + 1 To UBound(itx, 2)
                                ' Example: entry 0 requests 10 with 6 available and sheds Ctd 4. A
                                ' later-dated entry 1 requesting 12 drops to 8 before its own
                                ' turn, so units already removed are not counted again. Entries
                                ' with the same or an earlier date are left unchanged.
                                If itx(IStock_Case.iStock_Fecha, t2) > itx(IStock_Case.iStock_Fecha, t1) Then itx(IStock_Case.istock_ctdad, t2) = itx(IStock_Case.istock_ctdad, t2) - Ctd
                            Next
                        End If
                    End If
                Next
            Next
            Res = nMod > 0
            If IsMsg Then
                If Len(msg) > 0 Then
                    msg = vbCrLf & vbCrLf & msg
                End If
                If nMod = 0 Then
                    MsgBox("No se modificaron filas" & msg, vbInformation, NombreAPP)
                Else
                    If Delkeys.Count = 0 Then
                        MsgBox("Se modificaron " & Format(nMod) & " filas" & msg, vbInformation, NombreAPP)
                        Modif = True
                    Else
                        Dim msg1 As String
                        Modif = True
                        msg1 = "Se modificaron " & Format(nMod) & " filas" & vbCrLf & vbCrLf & _
                                    "A " & Format(Delkeys.Count) & _
                                    " filas se les asignó cantidad cero" & vbCrLf & "¿ Desea eliminarlas ?"
                        resp = (MsgBox(msg1, vbQuestion + vbDefaultButton2 + vbYesNo, NombreAPP) = vbYes)
                    End If
                End If
            End If
            If Delkeys.Count > 0 And (resp Or Not IsMsg) Then
                Eliminados = Delkeys
            End If
            Ajuste_StocksIng = nMod > 0
        Catch ex As Exception
            MsgBox("Error al ajustar stock" & vbCrLf & ex.Message & " - " & Err.Description, MsgBoxStyle.Critical, NombreAPP)
            Ajuste_StocksIng = nMod > 0
        End Try

    End Function

    ''' <summary>
    ''' Plain pass-through to pTasaAcum, exposed through the Idocumento interface.
    ''' </summary>
    Public Property TasaAcum As Double Implements brimeMex.brimeMex.Idocumento.TasaAcum

        Get

            TasaAcum = pTasaAcum
        End Get
        Set(ByVal Value As Double)
            pTasaAcum = Value
        End Set
    End Property

    Public Property SysAllowRead(Optional ByVal AllowEnabled As Boolean = False) As Boolean
        Get
            ' Reading always needs the type's read permission. Beyond that it is allowed when the
            ' record is not enabled, or for enabled records too when AllowEnabled is passed as
            ' True.
            Return (Not SysRecordEnabled Or AllowEnabled) And CurTipoDocto.SegAllowRead
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SysAllowWrite() As Boolean
        Get
            ' VB's And does not short-circuit, so VerCaja() runs on every read even when an
            ' earlier term is already False.
            Return SysRecordEnabled And CurTipoDocto.SegAllowWrite And Lock_Level < 3 And VerCaja()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property SysAllowCentraliza() As Boolean
        Get
            ' Requires a non-empty AsientoTipo on the document type, a non-empty Numero, and
            ' centraliza not equal to "S". Under Option Compare Text, that comparison ignores
            ' case.
            Return Len(Me.CurTipoDocto.AsientoTipo) > 0 And centraliza <> "S" And Numero <> ""
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SysAllowDelete() As Boolean
        Get
            ' Deletion needs a saved document (not BNuevo), delete permission, Lock_Level under 3,
            ' a document not yet centralized or emitted, and Count_Post equal to zero.
            Return Not BNuevo And CurTipoDocto.SegAllowDelete And Lock_Level < 3 And Not centraliza = "S" And Count_Post = 0 And Not Emitido
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property SysAllowExecute() As Boolean
        Get
            Return CurTipoDocto.SegAllowExecute
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property SysAllowAnula() As Boolean
        Get
            ' Voiding uses the delete permission, lock and Count_Post checks but, unlike
            ' SysAllowDelete, does not look at centraliza or Emitido.
            Return Not BNuevo And CurTipoDocto.SegAllowDelete And Lock_Level < 3 And Count_Post = 0 And CurTipoDocto.SegAllowDelete
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property SysAllowAprueba(Optional ByVal NewAprobacion As String = "") As Boolean
        Get
            ' Lock_Level must be exactly 0 here, and the current Aprobacion must differ from
            ' NewAprobacion. With the default empty argument, the getter returns False for a
            ' document whose Aprobacion is empty.
            Return SysRecordEnabled And CurTipoDocto.Aprobacion And SysAprobacion And Lock_Level = 0 And Aprobacion <> NewAprobacion
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SysAllowOpenClose() As Boolean
        Get
            ' Allowed while VigenciaLevel is below the CloseSystem level and Lock_Level is under
            ' 3.
            Return SysRecordEnabled And VigenciaLevel < VigenciaLevel_Case.VigenciaLevel_CloseSystem And Lock_Level < 3
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SysAllowGetPrevio(Optional ByVal Prompt As Boolean = False) As Boolean
        Get
            ' Lock_Level must be under 2 here, which is stricter than the limit for writing.
            Dim allow = SysRecordEnabled And CurTipoDocto.PreviosDoc And Lock_Level < 2 And CurTipoDocto.Prod
            If allow Then
                ' When TipoCtaCte is non-empty, IdCtacte must also be non-empty. With an empty
                ' TipoCtaCte this check passes.
                allow = Len(TipoCtaCte) = 0 Or Len(IdCtacte) > 0
            End If
            Return allow
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SysAllowEmite() As Boolean
        Get
            ' Emission needs the Emision flag, a non-empty FormatoImpresion, write permission, a
            ' document not yet emitted, and Lock_Level under 2.
            Return SysRecordEnabled And Not Emitido And CurTipoDocto.Emision And Len(CurTipoDocto.FormatoImpresion) > 0 And CurTipoDocto.SegAllowWrite And Lock_Level < 2
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property


End Class
End Namespace
