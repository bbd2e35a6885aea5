' Loads, validates and deletes a sales document and its related lists: products, three kinds of
' payment lines (cheque, card and cash) and formula lines. LeerDocumento drives one data-access
' object step by step: header, blobs, account refresh, reference number, products, origin
' balances, each payment kind, formulas, and finally the calculator. ValidaDatosFormulas converts
' formula amounts and may ask for supervisor approval through the ChangeValue event, recording
' success in PermisoOK. Option Compare Text makes every string "=" here case-insensitive, so
' checks such as "s", "TRUE", "D" and "True" match any letter case.
Option Compare Text
#Region "Imports"
Imports welreLix.elvavelBLPOSCore
Imports welreLix.elvavelBLComercialCore.Mod_Documentos.elvavelBLDocumentos
Imports zennoTec
Imports ElvavelGeneral

#End Region

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
Implements brimeMex.brimeMex.Idocumento          '04/04/2019
Implements brimeMex.brimeMex.IVigencia           '21/08/2019

#Region "Empty"

    'Para Adjuntos

#End Region
#Region "Variables Resultados - Cambios"

#End Region
#Region "ReadOnly - ReadWrite"

#End Region
#Region "Funciones Pagos y Ctacte"


    '10122016
    Public Function ValidaDatosFormulas(ByRef Swsolo1vez As Boolean, ByRef VAjusteDif As Double) As Boolean
        ' Resp starts False, so if raising ChangeValue leaves it unchanged, the approval counts as
        ' refused.
        Dim Resp As Boolean

        ' VAjusteDif starts at the subtotal and adds Factor*Monto for each formula with a nonzero
        ' factor. For example, Subtotal 1000 and one formula with Factor -1 and Monto 50 gives
        ' 950. The caller reads it back by reference.
        VAjusteDif = Me.Subtotal

        For Each fila As ElvavelDefinicionFormulas In Me.Formulas
            With fila
                If Me.BNuevo Then .BNuevo = True
                ' Converts the entered amount to base currency with the document rate, rounded to
                ' base-currency decimals. For example, MontoIngreso 10, Paridad 950 and 0 decimals
                ' gives 9500.
                .Monto = Math.Round((.MontoIngreso * Me.Paridad), Me.ParamG.DecimalesMonedaBase)
                .Ajuste = Math.Round((.AjusteIngreso * Me.Paridad), Me.ParamG.DecimalesMonedaBase)
                ' When the document currency differs from the second currency and that rate is
                ' positive, the base amount is divided back by it. Monto 9500 with ParidadBimoneda
                ' 950 gives 10. Otherwise the entered amount is used as it stands.
                If (Me.ParamG.Bimoneda <> Me.Moneda And Me.ParidadBimoneda > 0) Then
                    .MontoBimoneda = Math.Round((.Monto / Me.ParidadBimoneda), Me.ParamG.DecimalesBim)
                Else
                    .MontoBimoneda = Math.Round(.MontoIngreso, Me.ParamG.DecimalesBim)
                End If

                If .Factor <> 0 Then
                    VAjusteDif += (.Factor * .Monto)
                End If

                ' Supervisor approval is only considered for new documents on a register that uses
                ' discounts, for type "D" formulas with no expression and a positive amount.
                If Me.CurCajaPOS.UtilizaDescuentos And Me.BNuevo And .Tipo = "D" And .Expresion = "" Then
                    If .Monto > 0 Then
                        If PermisoDSL = False Then
                            ' There are two approval routes. With PmaxLP set and some product over
                            ' its maximum price-list discount, a "DSL" approval is requested.
                            ' Otherwise a "SUPER" approval is requested unless that permission is
                            ' already held. Setting PermisoOK after a grant stops later formulas,
                            ' and later calls, from asking again.
                            If Me.CurCajaPOS.PmaxLP And ValidaXSuperDSL() = True And PermisoOK = False Then
                                RaiseEvent ChangeValue(Resp, "DSL", Swsolo1vez, 0)
                                If Resp = False Then
                                    MsgBox("No cuenta con la autorización del supervisor para los D/R asignados.", vbInformation, NombreAPP)
                                    ' Return Nothing in a Boolean function yields False. The loop
                                    ' stops here, so the remaining formulas keep their previous
                                    ' converted amounts.
                                    Return Nothing
                                Else
                                    PermisoOK = True
                                End If
                            ElseIf PermisoSUPER = False And PermisoOK = False Then '06032018
                                RaiseEvent ChangeValue(Resp, "SUPER", Swsolo1vez, 0)
                                If Resp = False Then
                                    MsgBox("No cuenta con la autorización del supervisor para los D/R asignados.", vbInformation, NombreAPP)
                                    Return Nothing
                                Else
                                    PermisoOK = True
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next
        ' Reached only when no approval was refused, after every formula has been converted.
        Return True
    End Function
    '10122016
    Public Function ValidaCondPagoBloq(ByVal Cond) As Boolean
        Dim CondPagoVentas As elvavelCondpagoventas
        ' Returns True only when all of these hold: the condition's Vigencia is "s", the account
        ' is blocked, the condition is marked "TRUE" as blocked, and its code equals Cond. Cond is
        ' untyped, so it is compared as passed.
        CondPagoVentas = CurCajaPOS.CondPagoCaja(Cond)
        If CondPagoVentas.Vigencia = "s" Then
            If FCtacte.IsBloqueado Then
                If CondPagoVentas.Bloqueado = "TRUE" Then
                    If Cond = CondPagoVentas.Codigo Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False

    End Function
#End Region
#Region "Varios"

    '22/10/2019
    Public Function ValidaXSuperDSL() As Boolean
        ' Applies only to document types that use a price list. Returns True at the first product
        ' line with a code whose absolute discount/surcharge percentage exceeds its absolute
        ' maximum. For example, -12 against a maximum of 10 gives 12 > 10, so True.
        If Me.CurTipoDocto.ListaPrecio Then
            For Each fila As elvavelDocumentoD In Me.Productos
                With fila
                    If .producto <> "" And Math.Abs(.PorcentajeDR) > Math.Abs(.DefProd.Prod_LPMaxDesc) Then
                        Return True
                    End If
                End With
            Next
        End If
        Return False
    End Function


    '12/01/2022
    Public Function ValidaNSupervisado(ByVal LisPrecio As String) As Boolean

        ' Scans the register's active price lists by index from 1 to Count. The first list
        ' matching LisPrecio decides the result, and no match gives False.
        Dim I As Integer
        Dim Resultado As Boolean
        Resultado = False
        For I = 1 To cajaA.ListaPrecioCajaVigente.Count
            If cajaA.ListaPrecioCajaVigente(I).LisPrecio = LisPrecio Then
                Resultado = cajaA.ListaPrecioCajaVigente(I).DescNoSupervisado
                Exit For
            End If
        Next
        Return Resultado

    End Function

    ''' <summary>
    ''' Adds the entered amounts of cheque, card and cash payments and rounds only the final sum.
    ''' For example, 10.004 + 5.003 = 15.007 becomes 15.01 with 2 decimals.
    ''' </summary>
    Public Function Details2Total() As Double
        Dim Total As Double
        Dim Fila As elvavelDocumentoP
        For Each Fila In Pagos
            Total += Fila.MontoIngreso
        Next
        For Each Fila In PagosT
            Total += Fila.MontoIngreso
        Next
        For Each Fila In PagosE
            Total += Fila.MontoIngreso
        Next
        Return Math.Round(Total, Me.ParamG.DecimalesMoneda)
    End Function
    '06022017
    Public Function Details2Reset(ByVal tipo As String, ByVal col As Collection, Optional ByVal Linea As Integer = 0, Optional ByVal REPROC As Boolean = False) As Boolean
        ' Rebuilds or adjusts the payment-detail lines in col for the document's own payment
        ' condition. Loc_Recalcular is only set when lines are appended from scratch, so the other
        ' paths return False.
        Dim Loc_Recalcular As Boolean
        Dim D_Cuotas As Integer
        ' A lock level above 1 leaves the method with its default result of False.
        If Lock_Level > 1 Then Exit Function '11/01/2016
        ' With no payment condition and no existing lines, there is nothing to build.
        If Len(Me.condpago) = 0 And col.Count = 0 Then Exit Function
        Dim CondPagoVentas As elvavelCondpagoventas
        CondPagoVentas = CurCajaPOS.CondPagoCaja(Me.condpago)
        ' An empty collection without reprocessing gets fresh instalment lines. The instalment
        ' count is taken from the condition, and any value below 0 or above 240 is replaced by 1,
        ' so 300 becomes 1 while 0 passes through unchanged.
        If col.Count = 0 And REPROC = False Then
            D_Cuotas = CInt(CondPagoVentas.NroCuotas)
            If D_Cuotas < 0 Or D_Cuotas > 240 Then D_Cuotas = 1
            Loc_Recalcular = Me.Details2Append(col, tipo, CondPagoVentas, Me.condpago, D_Cuotas)
        Else
            ' A line number of 0 means the position after the last existing line.
            If Linea = 0 Then Linea = col.Count + 1
            'Calcula monto y setea la fecha de vencimiento a lo menos a la fecha actual
            If REPROC Then
                ' D_Cuotas is only assigned in the append branch, so on this path it is passed
                ' with its default value of 0.
                CalculaMontoPendienteMenos(col, tipo, D_Cuotas, CondPagoVentas, Linea, True, True)
            Else
                '12/01/2016
                CalculaMontoPendiente(col, tipo, D_Cuotas, Linea, True, True)
                CalculaFechaVCto(col, tipo, D_Cuotas, CondPagoVentas, Linea, True, True)
            End If
        End If
        Return Loc_Recalcular
    End Function
    '03/04/2017
    Public Function Details2ResetFV(ByVal pcondpago As String, ByVal tipo As String, ByVal col As Collection, Optional ByVal Linea As Integer = 0, Optional ByVal REPROC As Boolean = False) As Boolean
        ' Works like Details2Reset, but reads the condition from pcondpago. Outside the append
        ' branch it only recalculates due dates, not amounts. The guard and the append call still
        ' use Me.condpago.
        Dim Loc_Recalcular As Boolean
        Dim D_Cuotas As Integer
        If Lock_Level > 1 Then Exit Function '11/01/2016
        If Len(Me.condpago) = 0 And col.Count = 0 Then Exit Function
        Dim CondPagoVentas As elvavelCondpagoventas
        CondPagoVentas = CurCajaPOS.CondPagoCaja(pcondpago)
        If col.Count = 0 And REPROC = False Then
            '04/02/2016
            D_Cuotas = CInt(CondPagoVentas.NroCuotas)
            ' Any instalment count below 0 or above 240 is replaced by 1, as in Details2Reset.
            If D_Cuotas < 0 Or D_Cuotas > 240 Then D_Cuotas = 1
            Loc_Recalcular = Me.Details2Append(col, tipo, CondPagoVentas, Me.condpago, D_Cuotas)
        Else
            ' A line number of 0 means the position after the last existing line.
            If Linea = 0 Then Linea = col.Count + 1
            'Calcula monto y setea la fecha de vencimiento a lo menos a la fecha actual
            '12/01/2016
            CalculaFechaVCto(col, tipo, D_Cuotas, CondPagoVentas, Linea, True, True)
        End If
        ' Only the append branch sets a value, so the other path returns False.
        Return Loc_Recalcular
    End Function
#End Region

    '10082022
    Public Function BorrarDocumento(ByVal Documento As elvavelDocumento, ByVal canje As Boolean) As Boolean
        ' Deletes the document inside a single transaction on the document's connection. The work
        ' is committed only when the data-access delete returns "1" and Program_Write_Previo then
        ' succeeds. Every other outcome rolls back and returns False.
        Dim DA_Documentos As New zennoTec.elvavelPOSDA_Documentos
        Dim Mensaje As String

        'Inicializando el Data Access con el documento a guardar.
        DA_Documentos.ParamGeneral = ParamG '27 - 03 - 2007
        ' The parameters and the document must be set before the transaction opens and the delete
        ' runs.
        DA_Documentos.Documento = Documento
        Mensaje = ""
        ' Se inicia la transacción
        DA_Documentos.BeginTransaccion(Documento.ConexionGL)

        'Guardando la información del documento en las tablas físicas.
        If DA_Documentos.BorrarDocumento(Mensaje) = "1" Then
            'Guarda los datos provenientes de otras partes del sistema
            'antes de escribir los movimientos y los productos.
            If Program_Write_Previo(Documento, DA_Documentos, True, Mensaje, False, canje) Then
                'Realizando commit a la transacción.
                DA_Documentos.CommitTransaccion()
            Else
                ' A failure in Program_Write_Previo rolls back without a message here. Only a
                ' failed data-access delete shows the error text in Mensaje.
                DA_Documentos.RollbackTransaccion()
                Return False
            End If
        Else
            'Como no se obtuvo un ReturnOk(1) se comporta una transacción abierta.
            DA_Documentos.RollbackTransaccion()
            MsgBox("Error al eliminar los datos del documento: " & Mensaje, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
            Return False
        End If

        Return True
    End Function

    '31/01/2013
    Public Function GuardarCondicionPagoAutomatica()
        ' Stores the automatic-payment-condition flag as the text "True" or "False". None of these
        ' settings functions assigns a return value, so each returns Nothing.
        If appCondPagoA Then
            ' SaveSetting stores this in the current user's VB and VBA Program Settings registry
            ' area under "Raltaren\Comercial". The value is the text "True" or "False".
            SaveSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.CondPagoA", "True")
        Else
            SaveSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.CondPagoA", "False")
        End If
    End Function
    Public Function LeerCondicionPagoAutomatica()
        ' Any stored value other than "True", including the empty default when the setting is
        ' missing, reads as False. The match ignores letter case.
        appCondPagoA = IIf(GetSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.CondPagoA", "") = "True", True, False)
    End Function

    Public Function GuardarProductoXCtaCte()
        ' Stores the products-by-account flag as text, in the same registry section as the
        ' payment-condition flag.
        If appProductoXCtaCte Then
            SaveSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.ProdxCtacte", "True")
        Else
            SaveSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.ProdxCtacte", "False")
        End If
    End Function
    Public Function LeerProductoXCtaCte()
        ' Any value other than "True" in any letter case, including a missing setting, reads as
        ' False.
        appProductoXCtaCte = IIf(GetSetting("Raltaren\" & Trim("Comercial"), "INGDOCTO", "CFG.ProdxCtacte", "") = "True", True, False)
    End Function

    Public Function LeerDocumento(ByVal Documento As elvavelDocumento, Optional ByVal CANJE As Boolean = False) As Char
        ' Returns ReturnOk, ReturnErr or ReturnVac as a Char. Only the header and blob loads can
        ' stop the read early. The product, payment and formula loads are simply skipped when they
        ' do not return ReturnOk.
        Dim DA_Documentos As New elvavelPOSDA_Documentos                   ' Acceso a BD.
        Dim DS As DataSet                                   ' Dataset que almacena los datos recuperados. 
        Dim NumProductos As Integer                         ' Número de productos en el documento.
        Dim NumPagos As Integer                             ' Número de pagos del documento.
        Dim NumFormulas As Integer
        Dim Retorno As Char                                 ' Estado del retorno de datos.
        Dim I As Integer       ' Indices de ciclo.
        Dim Linea As ElvavelDefinicionFormulas
        Dim CtaCte As String
        Dim Producto As elvavelDocumentoD
        Dim Pago As elvavelDocumentoP
        With DA_Documentos
            '-------------- Cargar datos del documento -------------------------
            'Inicializando el Data Access con el documento a guardar.
            .Documento = Documento
            ' The header load must come first, because later loads use the document's keys. An
            ' error or an empty result stops the read with a message.
            Retorno = .LoadDocumento2()
            Select Case Retorno
                Case ReturnErr
                    MsgBox("Error al obtener los datos del documento", MsgBoxStyle.Critical, "Personal")
                    LeerDocumento = ReturnErr
                    Exit Function
                Case ReturnVac
                    MsgBox("No existe el documento", MsgBoxStyle.Information, "Personal")
                    LeerDocumento = ReturnVac
                    Exit Function
            End Select
            '------------------------------------------------------------------
            '---------------------- Leer los BLOBS -----------------------------
            Retorno = .LoadBlobsDocumento(Me.TipoDocto, Me.Correlativo, Me.EsErp, Me.ArrAdjunto, Me.ArrLargoC)
            Select Case Retorno
                Case ReturnErr
                    MsgBox("Error al obtener los datos de blobs", MsgBoxStyle.Critical, "Documentos")
                    LeerDocumento = ReturnErr
                    Exit Function
                Case ReturnVac
                    MsgBox("No existen blobs", MsgBoxStyle.Information, "Documentos")
                    LeerDocumento = ReturnVac
                    Exit Function
            End Select
            '--------------OBTENCION DE CTACTE   Cargar datos complementarios a la ficha  ---------------
            CtaCte = Documento.IdCtacte
            ' Clearing IdCtacte and then assigning the saved value makes the property see a
            ' changed value. The read-only flag is kept True only for that reassignment.
            Documento.IdCtacte = ""
            PSwSoloLecturaCtacte = True
            Documento.IdCtacte = CtaCte
            PSwSoloLecturaCtacte = False

            '--------------OBTENCION DE REFERENCIA    Cargar datos complementarios a la ficha  ---------------
            If Documento.RefCorrelativo <> 0 Then
                ' Runs only when a reference correlativo exists. A reference number that is not
                ' found shows a message, but the read carries on.
                Documento.RefNumero = .ObtenerNumeroRef()
                If Documento.RefNumero = "" Then
                    MsgBox("No se encontró documento de referencia, tipo=" & RefTipoDocto & ", Correlativo=" & RefCorrelativo, MsgBoxStyle.Critical, Me.NombreAPP)
                End If
            End If
            ' Count_Pre is reset here and then counts the products that carry an origin document.
            Count_Pre = 0
            Count_Post = 0
            '-------------------CARGAR LOS PRODUCTOS DEL DOCUMENTO ---------------------------------
            Documento.Productos = New Collection
            '11/10/2022
            Retorno = .LoadProductos(Documento.CurTipoDocto.ListaPrecio, TD_ProdFields, TD_AuxFields, TD_ProdFieldsGr)
            ' Product rows replace the product collection only when the load succeeds.
            If Retorno = ReturnOk Then
                DS = .ReturnDS                          'Cargando los datos recuperados
                NumProductos = DS.Tables(0).Rows.Count   'Capturando la cantidad de productos obtenidos.
                Dim UIndex As Integer
                ' First one empty line is added per returned row. CargarColeccionProductos then
                ' fills those lines from the DataSet, and PostReadProductos finishes each one.
                For UIndex = 1 To NumProductos
                    AgregarNuevaLinea(UIndex, Documento, Me.ParamG, Me.calc)
                Next
                '14/09/2022
                .Documento = Documento
                .Curtipodocto = Me.CurTipoDocto
                .CargarColeccionProductos(DS, CANJE, False)
                For I = 1 To Me.Productos.Count
                    Me.Productos(I).PostReadProductos()
                Next
            End If
            '--------------------24/09/2010 Obtener Saldos Origen -------------------------------------
            'de los productos sy obtiene el saldo de la tabla
            Dim ColM As Collection
            Dim resultado As Object
            ' Get_SaldosOrigen fills ColM, keyed "type/correlativo/sequence". For each product
            ' with an origin, the loaded balance is kept in SaldoOrigenReal and SaldoOrigen takes
            ' element 1 of the lookup. For example, type T, correlativo 120 and sequence 3 gives
            ' key "T/120/3".
            Get_SaldosOrigen(Me, ColM, True)
            For Each Producto In Me.Productos
                With Producto
                    If .CorrelativoOrigen <> 0 Then
                        resultado = ColM(.TipodoctoOrigen & "/" & .CorrelativoOrigen & "/" & .SecuenciaOrigen)
                        .SaldoOrigenReal = .SaldoOrigen
                        .SaldoOrigen = resultado(1)
                        Count_Pre += 1
                    End If
                End With
            Next

            '26022015
            If Me.cajaA.TipoPagoCheque <> "" Then
                '-----------------------   Cargando los pagos con cheques   --------------------------------
                Documento.Pagos = New Collection
                ' Cheque payments are loaded only when the register defines a cheque payment type.
                ' One payment object per row is created with its document and parameters, then
                ' CargarColeccionPagos fills them.
                Retorno = .LoadPagos(Me.cajaA.TipoPagoCheque)
                If Retorno = ReturnOk Then
                    DS = .ReturnDS                      'Cargando los datos recuperados
                    NumPagos = DS.Tables(0).Rows.Count   'Capturando la cantidad de pagos obtenidos.
                    For I = 1 To NumPagos
                        Pago = New elvavelDocumentoP
                        Pago.Documento = Me  '26122011
                        Pago.Paramg = Me.ParamG '04102012
                        Documento.Pagos.Add(Pago)
                    Next
                    '26022015
                    .Documento = Documento
                    .CargarColeccionPagos(DS, Documento.Pagos, Me.cajaA.CondPagoCaja)
                End If
            End If
            '-----------------------   Cargando los pagos con Tarjetas   --------------------------------
            If Me.cajaA.TipoPagoTarjeta <> "" Then
                ' Card payments follow the same steps as cheques: a fresh collection, empty
                ' payment objects, then fill.
                Documento.PagosT = New Collection
                Retorno = .LoadPagos(Me.cajaA.TipoPagoTarjeta)
                If Retorno = ReturnOk Then
                    DS = .ReturnDS                      'Cargando los datos recuperados
                    NumPagos = DS.Tables(0).Rows.Count   'Capturando la cantidad de pagos obtenidos.
                    For I = 1 To NumPagos
                        Pago = New elvavelDocumentoP
                        Pago.Documento = Me  '26122011
                        Pago.Paramg = Me.ParamG '04102012
                        Documento.PagosT.Add(Pago)
                    Next
                    '26022015
                    .Documento = Documento
                    .CargarColeccionPagos(DS, Documento.PagosT, Me.cajaA.CondPagoCaja)
                End If
            End If

            '-----------------------   Cargando los pagos con Efectivo   --------------------------------

            If Me.cajaA.TipoPagoEfectivo <> "" Then
                ' Cash payments follow the same steps. The collection is replaced only when the
                ' register defines a cash type.
                Documento.PagosE = New Collection
                Retorno = .LoadPagos(Me.cajaA.TipoPagoEfectivo)
                If Retorno = ReturnOk Then
                    DS = .ReturnDS                      'Cargando los datos recuperados
                    NumPagos = DS.Tables(0).Rows.Count   'Capturando la cantidad de pagos obtenidos.
                    For I = 1 To NumPagos
                        Pago = New elvavelDocumentoP
                        Pago.Documento = Me  '26122011
                        Pago.Paramg = Me.ParamG '04102012
                        Documento.PagosE.Add(Pago)
                    Next
                    ' Pago is still the last object created in the loop, so only that one gets the
                    ' document's parameters again.
                    Pago.Paramg = Documento.ParamG
                    '26022015
                    .Documento = Documento
                    .CargarColeccionPagos(DS, Documento.PagosE, Me.cajaA.CondPagoCaja)
                End If
            End If
            '8888888888888888888888888888 CARGANDO LAS FORMULAS  88888888888888888888888888
            'Cargar las fórmulas
            Retorno = .LoadFormulas()
            ' Decimal settings are applied to the formula entries already in the collection before
            ' they are filled. This branch creates no new formula objects, unlike the product and
            ' payment loads.
            If Retorno = ReturnOk Then
                DS = .ReturnDS        'Cargando los datos recuperados
                NumFormulas = DS.Tables(0).Rows.Count   'Capturando la cantidad de fórmulas obtenidas.
                For I = 1 To Documento.Formulas.Count
                    ' These decimal settings are applied one entry at a time to every formula
                    ' already in the collection.
                    Documento.Formulas(I).decMB = Me.ParamG.DecimalesMoneda
                    Documento.Formulas(I).formatdecmb = Me.ParamG.FormatDecMoneda
                Next
                .Documento = Documento
                .CargarColeccionFormulas(DS, Documento.Formulas)
            End If

            ' The calculator is pointed at the loaded document and currency settings before any
            ' recalculation.
            Me.calc.documento = Documento
            Me.calc.DBtable = Documento
            Me.calc.ParamGeneral = Me.ParamG
            Me.calc.decMB = Me.ParamG.DecimalesMoneda
            Me.calc.MonedaBase = Me.ParamG.MonedaBase

            If Documento.BNuevo = False Then
                ' Totals are recalculated only for documents that were already saved, not for new
                ' ones.
                Me.calc.CalculateAll()
            End If

            ' ReturnOk is reported even when the product, payment or formula loads returned
            ' nothing.
            LeerDocumento = ReturnOk
        End With
    End Function

    Public Function LeerDocumentos(ByVal documento As elvavelDocumento, ByVal tipodocto As String, ByVal fechaIni As DateTime, ByVal fechafin As DateTime, ByVal NumeroIni As String, ByVal NumeroFin As String) As Char
        ' Loads the documents of one type within a date range and a number range. The result is
        ' kept in the DS field, and its first table becomes the grid source.
        Dim DA_Documentos As New elvavelPOSDA_Documentos                   ' Acceso a BD.
        Dim Retorno As Char                                 ' Estado del retorno de datos.
        DA_Documentos.Documento = documento
        ' An error or an empty result shows a message and returns before the DS field is replaced.
        Retorno = DA_Documentos.LoadDocumentos(tipodocto, fechaIni, fechafin, NumeroIni, NumeroFin)  '03 - 01 - 2007
        Select Case Retorno
            Case ReturnErr
                MsgBox("Error al obtener los documentos", MsgBoxStyle.Critical, "Consulta de Documentos")
                LeerDocumentos = ReturnErr
                Exit Function
            Case ReturnVac
                MsgBox("No existen datos del documento", MsgBoxStyle.Information, "Consulta de Documentos")
                LeerDocumentos = ReturnVac
                Exit Function
        End Select
        Me.DS = DA_Documentos.ReturnDS                      'Cargando los datos recuperados
        '09/08/2023
        Me.pDtGrDocumentos = Me.DS.Tables(0)
        LeerDocumentos = ReturnOk
    End Function
End Class
End Namespace
