' Handles clearing, validating and saving a point-of-sale document and checking its reference
' document. Clear resets the header to defaults and empties the product detail. SaveDocumento and
' SaveDocumentoMultiple validate and may switch a fiscal document whose lines are all exempt to
' the type's exempt document type, drawing a new number for it. They then write header, products,
' formulas, payments and the Program_Write_Previo rows inside one open transaction per document,
' rolling back on the first failure. Valida_Referencia keeps its last database lookup in the
' PTipoDoctoRef group of fields. Option Compare Text makes every string comparison here
' case-insensitive, so a Vigencia of "a" matches "A".
Option Compare Text
Imports elvavelBLComercialCore
Imports brimeMex.brimeMex
Imports brimeMex.brimeMex.elvavelCanal
Imports elvavelBLPOSCore
Imports zennoTec
Imports ElvavelGeneral

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
      Implements Idocumento
      Implements IVigencia

#Region "Propiedades publicas"
#Region "Cabecera"
   ''' <summary>
   ''' Plain wrapper over pClasificacion with no checks; callers through Idocumento read and write
   ''' the same field.
   ''' </summary>
   Property Clasificacion As String Implements Idocumento.Clasificacion
      Get
         Return pClasificacion
      End Get
      Set(ByVal value As String)
         pClasificacion = value
      End Set
   End Property

   ''' <summary>
   ''' Clear does not reset this value, so it carries over when a document object is cleared and
   ''' reused.
   ''' </summary>
   Public Property FechaApertura As Date Implements Idocumento.FechaApertura

   ''' <summary>
   ''' Backed by pComprador, which Clear does not reset either.
   ''' </summary>
   Public Property Comprador As String Implements brimeMex.brimeMex.Idocumento.Comprador
      Get
         Return pComprador
      End Get
      Set(ByVal value As String)
         pComprador = value
      End Set
   End Property

#End Region
#End Region

   ''' <summary>
   ''' Sets every header field back to its starting value and replaces the product detail. Bodega
   ''' and CodLocal are read from CurCajaPOS, so that object must be set before calling or the With
   ''' block throws a NullReferenceException.
   ''' </summary>
   Public Function Clear() As Boolean
      With Me
         .pCorrelativo = 0
         .pCliente = ""
         .pNumero = ""
         .pMoneda = ""
         .pParidad = 0
         .pEstado = ""
         .pFecha = Now()
         ' Built from Year*100+Month of Fecha, giving a yyyymm integer; a date in month 7 yields a
         ' value ending in 07.
         .pPeriodoLibro = Year(Fecha) * 100 + Month(Fecha)
         .pFechaVcto = Now()
         .pFechaContab = Now()
         .pVendedor = ""
         .pctacte = ""
         ' Valida_Referencia shows this value through StrConv with vbProperCase, so "CLIENTE"
         ' appears to the user as "Cliente".
         .pTipoCtaCte = "CLIENTE"
         .pIdCtacte = ""
         .pCliente = ""
         .pBodega = .CurCajaPOS.BodegaC
         .pCodLocal = .CurCajaPOS.LocalC
         .pVendedor = ""
         .pCentroCosto = ""
         .pAnalisis = ""

         'tablas moviditet
         .pAnalisis1 = ""
         .pAnalisis2 = ""
         .pAnalisis3 = ""
         .pAnalisis4 = ""
         .pAnalisis5 = ""
         .pAnalisis6 = ""
         .pAnalisis7 = ""
         .pAnalisis8 = ""
         .pAnalisis9 = ""
         .pAnalisis10 = ""
         .pAnalisis11 = ""
         .pAnalisis12 = ""
         .pAnalisis13 = ""
         .pAnalisis14 = ""
         .pAnalisis15 = ""
         .pAnalisis16 = ""
         .pAnalisis17 = ""
         .pAnalisis18 = ""
         .pAnalisis19 = ""
         .pAnalisis20 = ""
         .pAnalisis21 = ""
         .pAnalisis22 = ""
         .pAnalisis23 = ""
         .pAnalisis24 = ""
         .pAnalisis25 = ""
         .pAnalisis26 = ""
         .pAnalisis27 = ""
         .pAnalisis28 = ""
         .pAnalisis29 = ""
         .pAnalisis30 = ""
         .pAnalisis31 = ""
         .pAnalisis32 = ""
         .pAnalisis33 = ""
         .pAnalisis34 = ""
         .pAnalisis35 = ""
         .pAnalisis36 = ""
         .pAnalisis37 = ""
         .pAnalisis38 = ""
         .pAnalisis39 = ""
         .pAnalisis40 = ""
         .pAnalisis41 = ""
         .pAnalisis42 = ""
         .pAnalisis43 = ""
         .pAnalisis44 = ""
         .pAnalisis45 = ""
         .pAnalisis46 = ""
         .pAnalisis47 = ""
         .pAnalisis48 = ""
         .pAnalisis49 = ""
         .pAnalisis50 = ""
         .pAnalisis51 = ""
         .pAnalisis52 = ""
         .pAnalisis53 = ""
         .pAnalisis54 = ""
         .pAnalisis55 = ""
         .pAnalisis56 = ""
         .pAnalisis57 = ""
         .pAnalisis58 = ""
         .pAnalisis59 = ""
         .pAnalisis60 = ""

         .pZona = ""
         .pTipoCta = ""
         .pMoneda = ""
         ' This later assignment wins over the 0 set above, so a cleared document ends with parity
         ' 1, while pParidadBimoneda stays 0.
         .pParidad = 1
         .pRefTipoDocto = ""
         .pRefCorrelativo = 0
         .pRefNumero = ""
         .pNeto = 0
         .pSubtotal = 0
         .ptotal = 0

         .pNetoIngreso = 0
         .pSubtotalIngreso = 0
         .ptotalIngreso = 0

         .pNetoBimoneda = 0
         .pSubTotalBimoneda = 0
         .pTotalBimoneda = 0
         .pParidadBimoneda = 0
         .pcentraliza = ""
         .pValoriza = ""
         .pCosteo = ""
         .pAprobacion = ""
         .pEstado = ""
         .pFechaEstado = Now()
         .pVigencia = ""
         .pEmitido = False
         .pEmision = False

         .pTipoComprobante = ""
         .pNroComprobante = 0
         .pFechaComprobante = "01/01/1900"

         .pFactorMonto = 0
         .pFactorMontoProyectado = 0
         .pGlosa = ""
         .pComentario = ""
         .pPorcentajeAsignado = 0
         .pAdjuntos = False

         .pDireccion = ""
         .pCiudad = ""
         .pcomuna = ""
         .pEstadoDir = ""
         .ppais = ""
         .pContacto = ""

         'Información de modificaciones:
         .pFechaModif = "01/01/1900"
         .pFechaUModif = "01/01/1900"
         ' The modifying user is taken from Usuario, so even a cleared document records who is
         ' working on it.
         .pUsuarioModif = .Usuario

         'info adicionales
         .pDrCondPago = 0
         .pPorcDr1 = 0
         .pPorcDr2 = 0
         .pPorcDr3 = 0
         .pPorcDr4 = 0
         .pParidadAdic = 0
         .pCajaOrigen = ""
         .pPagoDocto = 0
         .pDonacion = 0
         .pEsSap = False
         'detalle
         .Productos = New Collection
         .DtGrProductos.Rows.Clear()
      End With
   End Function
   ''' <summary>
   ''' Checks the register through VerCaja on Me, but shows the caja of Documento in the message.
   ''' vbFalse (0) and vbTrue (-1) convert to the Boolean False and True.
   ''' </summary>
   Public Function ValidarDatos(Documento As elvavelDocumento) As Boolean
      If Me.VerCaja() = False Then
            MsgBox("Caja: " & Documento.caja & " cerrada, no es posible grabar.", vbExclamation)
         Return vbFalse
      End If

      If Not ValidaDatos(Documento) Then Return vbFalse

      Return vbTrue
   End Function

   ''' <summary>
   ''' Validates Documento, but the data layer is handed Me, so Me is the object whose fields are
   ''' written. The result is True only after CommitTransaccion. An Exit Function on the numbering
   ''' paths returns the Boolean default, False.
   ''' </summary>
   Public Function SaveDocumento(Documento As elvavelDocumento) As Boolean
      Dim daDocs As New elvavelPOSDA_Documentos
      Dim Msgerr As String
      Dim EsExento As Boolean
      Dim CurtipoDoctoTemp As Collection
      Dim Resultados As Boolean
      Dim CorrelativoTemp As Long
      Dim TipoDoctoTemp As String = ""
      Dim NumeroTemp As String
      Dim FueraDeCaja As Boolean
      Dim SoloExent As Boolean

      ' ParamG must be on daDocs before any of its data calls below.
      daDocs.ParamGeneral = ParamG
      CorrelativoTemp = 0
      FueraDeCaja = False

      ' When validation fails the method returns False at the end without a message of its own.
      If ValidaDatos(Documento) Then

         '****SI EL SOLO EXENTO Y ES DOCUMENTO FISCAL CAMBIAR TIPO DE DOCUMENTO
         SoloExent = SoloExento()

         ' A fiscal type whose lines are all exempt is switched to the type named in Doctoexento.
         ' The original type code is kept in TipoDoctoTemp and restored only after a successful
         ' commit. Formulas is copied out before TipoDocto changes and assigned back afterwards,
         ' so the formulas in effect before the switch stay on the document.
         If SoloExent And Me.CurTipoDocto.IsFiscal Then
            FueraDeCaja = Me.CurTipoDocto.IsFiscal
            'si es fuera de caja, primero creo nueva copia de tipo de documento para dejarla creada 
            TipoDoctoTemp = TipoDocto
            CurtipoDoctoTemp = Formulas
            TipoDocto = CurTipoDocto.Doctoexento
            Formulas = CurtipoDoctoTemp
            MsgBox("Documento sólo tiene asignado productos exentos," & vbCr &
                     "por lo tanto no se emitirá en impresora fiscal, " & " " & vbCr &
                     "se generará un nuevo documento " & UCase(Me.CurTipoDocto.Doctoexento), vbInformation, "Ingreso de movimientos de venta")
            Me.swExento = vbTrue
            'si asigna numera documento, se presenta mensaje para entrar nuevo numero de documento
            'identificar si tipo de docto asigna numero
            If Me.CurTipoDocto.AsignaNumero Then
               Me.CurTipoDocto.CorrelativoNuevo = 0
               Me.CurTipoDocto.TipoDocto = Me.TipoDocto
               Me.Correlativo = Me.CurTipoDocto.ObtenerCorrelativo(Me.CurTipoDocto)
               'Bucar nuevo numero de documento si no existe, con series concatenadas
               If Me.Correlativo = vbFalse Then
                  Exit Function
               Else
                  ' IncrementaSeries gives one "X" per series character. With LargoSerie 3 and
                  ' Correlativo 125, NumeroTemp is "XXX125", which Format_NumeroDocto writes into
                  ' Me.Numero using the type's series and number lengths.
                  NumeroTemp = Me.IncrementaSeries & Format(Correlativo, "0")
                  If Not Me.CurTipoDocto.Format_NumeroDocto(Me.CurTipoDocto, NumeroTemp, Me.Numero, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoSerie, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoNumero, "") Then Exit Function
               End If
            End If
            FueraDeCaja = True
         ElseIf Me.BNuevo And Me.CurTipoDocto.AsignaNumero And Me.Numero = "" Then
            Me.Correlativo = Me.CurTipoDocto.ObtenerCorrelativo(Me.CurTipoDocto)
            If Me.Correlativo = vbFalse Then Exit Function
            NumeroTemp = Me.IncrementaSeries & Format(Correlativo, "0")
            If Not Me.CurTipoDocto.Format_NumeroDocto(Me.CurTipoDocto, NumeroTemp, Me.Numero, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoSerie, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoNumero, "") Then Exit Function
         End If
         'En esta parte se asigna un valor a la clases de acceso a datos para hacer la inserción en la bd
         daDocs.Curtipodocto = Me.CurTipoDocto
         daDocs.Documento = Me
         ' When the type does not use a price list, the price list is blanked before saving.
         If Documento.CurTipoDocto.ListaPrecio = vbFalse Then
            Documento.ListaPrecio = ""
         End If

         'Para permitir grabar en división pedido de venta cuando está en estado preparado, parcial o terminado
         If (WriteLock_Level = 2 And Not (PermisoME And Lock_Level = 2 And Lock_Info = "DOCUMENTO Emitido" And Me.Vigencia = "S" And centraliza <> "S")) Or (Emitido = vbFalse And Me.Vigencia = "A") Then
            Return Program_Write_Locked(Msgerr)
         End If

         ' Every write from here to CommitTransaccion shares this transaction on ConexionGL. Each
         ' save step returns "1" on success, and any other value rolls back and shows Msgerr.
         daDocs.BeginTransaccion(ConexionGL)
         If daDocs.SaveDocumentos(Msgerr, Me.CurTipoDocto.Aprobacion) = "1" Then
            If daDocs.SaveProductos(Msgerr) = "1" Then
               If daDocs.SaveFormulas(Msgerr) = "1" Then
                  If daDocs.SavePagos(Msgerr) = "1" Then
                     'Inserta Invmov, Invmovprd, multiempresa
                     If (Save_Vigencia <> Vigencia) And (Save_Vigencia = "A" Or Me.Vigencia = "A") And Count_Pre > 0 Then
                        If Program_Write_Previo(Documento, daDocs, vbTrue, Msgerr, (Save_Vigencia = "A"), False) = vbFalse Then
                           daDocs.RollbackTransaccion()
                           MsgBox(Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                           Return vbFalse
                        End If
                     Else
                        If Program_Write_Previo(Documento, daDocs, vbFalse, Msgerr, False, False) = vbFalse Then
                           daDocs.RollbackTransaccion()
                           MsgBox(Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                           Return vbFalse
                        End If
                     End If

                     'Inserta Comisiones
                     Dim vSinCtacte As Boolean = vbFalse
                     ' vSinCtacte is True when the type has an AsientoTipo; an empty AsientoTipo
                     ' gives False.
                     vSinCtacte = Len(Me.CurTipoDocto.AsientoTipo) > 0
                     ' Runs the approval procedure inside the same transaction; anything other
                     ' than ReturnOk rolls back the whole document.
                     If daDocs.Exec_SP_Aprobacion(Msgerr, "1", UsuarioActual, PermisosParam, vSinCtacte) <> ReturnOk Then
                        daDocs.RollbackTransaccion()
                        MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                        Return vbFalse
                     End If

                     ' The commission procedure runs only for types with Recalcular off.
                     If Me.CurTipoDocto.Recalcular = vbFalse Then
                        If daDocs.Exec_SP_Comision(Msgerr, "COMISION_SP") <> ReturnOk Then
                           daDocs.RollbackTransaccion()
                           MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                           Return vbFalse
                        End If
                     End If

                     ' This is the last step before commit, so its failure also undoes the header,
                     ' lines, payments and approval already written.
                     If daDocs.Exec_SP_copiaIdDoctoComercial(Msgerr, "1") <> ReturnOk Then
                        daDocs.RollbackTransaccion()
                        MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                        Return vbFalse
                     End If
                     daDocs.CommitTransaccion()

                     ' After commit, a reserved CorrelativoNuevo that matches the number just
                     ' saved is reset to 0 on the type.
                     If Me.BNuevo And Correlativo = CurTipoDocto.CorrelativoNuevo Then
                        CurTipoDocto.CorrelativoNuevo = 0
                     End If
                     ' Puts back the type code held in TipoDoctoTemp when the exempt switch
                     ' happened, both on the document and on CurTipoDocto.
                     If SoloExent And FueraDeCaja Then
                        TipoDocto = TipoDoctoTemp
                        CurTipoDocto.TipoDocto = TipoDocto
                     End If
                  Else
                     daDocs.RollbackTransaccion()
                     MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                     Return vbFalse
                  End If
               Else
                  daDocs.RollbackTransaccion()
                  MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                  Return vbFalse
               End If
            Else
               daDocs.RollbackTransaccion()
               MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
               Return vbFalse
            End If
         Else
            daDocs.RollbackTransaccion()
            MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
            Return vbFalse
         End If
      Else
         Return vbFalse
      End If

      Return True
   End Function

   ''' <summary>
   ''' Refuses with a message and False when the document is emitted, its Vigencia is not "A", and
   ''' either WriteLock_Level is not 2 or it is new. For example, an existing emitted document at
   ''' level 1 with Vigencia "S" is refused. Otherwise it calls the data layer's
   ''' Program_Write_Locked with SysRecordModified(False, False), then Program_Write_Previo, without
   ''' starting a transaction here.
   ''' </summary>
   Private Function Program_Write_Locked(ByRef Msgerr As String) As Boolean
      Dim DaDocs As New zennoTec.elvavelPOSDA_Documentos
      DaDocs.ParamGeneral = ParamG
      Dim resultado As Boolean = vbFalse
      Dim strSQL As String

      If (WriteLock_Level <> 2 Or BNuevo) And Emitido And Not Me.Vigencia = "A" Then
         Msgerr = "Error interno. Proceso reservado sólo para documentos bloqueados por procesos."
         Exit Function
      End If
      DaDocs.Documento = Me
      DaDocs.Program_Write_Locked(Msgerr, Me.SysRecordModified(False, False))
      ' Same Vigencia-change test as SaveDocumento, with the added rule that the type must not use
      ' DetalleSimple.
      If Save_Vigencia <> Vigencia And Not Me.CurTipoDocto.DetalleSimple And (Save_Vigencia = "A" Or Vigencia = "A") And Count_Pre > 0 Then
         If Program_Write_Previo(Me, DaDocs, vbTrue, Msgerr, (Save_Vigencia = "A"), False) = vbFalse Then
            Exit Function
         End If
      Else
         If Program_Write_Previo(Me, DaDocs, vbFalse, Msgerr, False, False) = vbFalse Then
            Exit Function
         End If
      End If

      ' True only when Program_Write_Previo succeeded; its earlier Exit Function calls return
      ' False.
      Return True

   End Function

   ''' <summary>
   ''' Saves a return document (DocumentoDev, pass 1, daDocs2) and a sale document (DocumentoBol,
   ''' pass 2, daDocs) so they succeed or fail together. The first transaction stays open while the
   ''' second is written, and both are committed only at the end of pass 2. The exempt switch and
   ''' numbering act on Me, not on DocumentoTemp.
   ''' </summary>
   Public Function SaveDocumentoMultiple(DocumentoBol As elvavelDocumento, DocumentoDev As elvavelDocumento) As Boolean
      Dim daDocs As New zennoTec.elvavelPOSDA_Documentos
      Dim daDocs2 As New zennoTec.elvavelPOSDA_Documentos

      Dim Msgerr As String
      Dim EsExento As Boolean
      Dim CurtipoDoctoTemp As ElvavelTipoDocumento
      Dim Resultados As Boolean
      Dim CorrelativoTemp As Long
      Dim TipoDoctoTemp As String = ""
      Dim NumeroTemp As String
      Dim FueraDeCaja As Boolean
      Dim SoloExent As Boolean

      CorrelativoTemp = 0
      FueraDeCaja = False
      Dim DocumentoTemp As elvavelDocumento
      For y As Integer = 1 To 2
         If y = 1 Then
            DocumentoTemp = DocumentoDev
            daDocs2.Documento = DocumentoTemp
            daDocs2.ParamGeneral = ParamG
            ' The register is checked once, on the first pass; the second pass relies on that
            ' result.
            If Me.VerCaja() = False Then
               MsgBox("Caja: " & DocumentoTemp.caja & " cerrada, no es posible grabar.", vbExclamation)
               Return vbFalse
            End If
         End If
         If y = 2 Then
            DocumentoTemp = DocumentoBol
            daDocs.Documento = DocumentoTemp
            daDocs.ParamGeneral = ParamG
         End If

         ' A validation failure on pass 2 rolls back the transaction pass 1 left open; on pass 1
         ' nothing has started yet.
         If ValidaDatos(DocumentoTemp) Then

            '****SI EL SOLO EXENTO Y ES DOCUMENTO FISCAL CAMBIAR TIPO DE DOCUMENTO
            SoloExent = SoloExento()
            ' Same exempt switch as SaveDocumento, but Formulas is not preserved and there is no
            ' branch that numbers a new document without a number.
            If SoloExent And Me.CurTipoDocto.IsFiscal Then
               FueraDeCaja = Me.CurTipoDocto.IsFiscal
               'si es fuera de caja, primero creo nueva copia de tipo de documento para dejarla creada 
               TipoDoctoTemp = TipoDocto
               TipoDocto = CurTipoDocto.Doctoexento
               MsgBox("Documento sólo tiene asignado productos exentos," & vbCr &
                     "por lo tanto no se emitirá en impresora fiscal, " & " " & vbCr &
                        "se generará un nuevo documento " & UCase(Me.CurTipoDocto.Doctoexento), vbInformation)
               Me.swExento = vbTrue
               'si asigna numera documento, se presenta mensaje para entrar nuevo numero de documento
               'identificar si tipo de docto asigna numero
               If Me.CurTipoDocto.AsignaNumero Then

                  Me.CurTipoDocto.CorrelativoNuevo = 0
                  Me.CurTipoDocto.TipoDocto = Me.TipoDocto
                  Me.Correlativo = Me.CurTipoDocto.ObtenerCorrelativo(Me.CurTipoDocto)
                  'Bucar nuevo numero de documento si no existe, con series concatenadas
                  If Me.Correlativo = vbFalse Then
                     Exit Function
                  Else
                     NumeroTemp = Me.IncrementaSeries & Format(Correlativo, "0")
                     If Not Me.CurTipoDocto.Format_NumeroDocto(Me.CurTipoDocto, NumeroTemp, Me.Numero, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoSerie, DbTipoDocto.DBTipoDoctos(Me.TipoDocto).LargoNumero, "") Then Exit Function
                  End If
               End If
               FueraDeCaja = True
            End If

            'En esta parte se asigna un valor a la clases de acceso a datos para hacer la inserción en la bd
            If y = 1 Then
               ' The return document's transaction is deliberately left open here; it is committed
               ' or rolled back during pass 2.
               daDocs2.BeginTransaccion(DocumentoTemp.ConexionGL)
               ' These conditions are joined with AndAlso, so the save steps stop at the first
               ' failure. Msgerr then holds the failing step's message.
               If daDocs2.SaveDocumentos(Msgerr, Me.CurTipoDocto.Aprobacion) = "1" AndAlso
                  daDocs2.SaveProductos(Msgerr) = "1" AndAlso
                  daDocs2.SaveFormulas(Msgerr) = "1" AndAlso
                  daDocs2.SavePagos(Msgerr) = "1" Then

                  'Inserta Invmov, Invmovprd, multiempresa
                  If Program_Write_Previo(DocumentoTemp, daDocs2, vbFalse, Msgerr, vbFalse, False) = vbFalse Then
                     daDocs2.RollbackTransaccion()
                     MsgBox(Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                     Return vbFalse
                  End If

                  ' Compares the correlativo of Me with the reserved value on DocumentoTemp's type
                  ' and clears it there.
                  If Me.BNuevo And Correlativo = DocumentoTemp.CurTipoDocto.CorrelativoNuevo Then
                     DocumentoTemp.CurTipoDocto.CorrelativoNuevo = 0
                  End If
                  If SoloExent And FueraDeCaja Then
                     TipoDocto = TipoDoctoTemp
                     DocumentoTemp.CurTipoDocto.TipoDocto = TipoDocto
                  End If
               Else
                  daDocs2.RollbackTransaccion()
                  MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                  Return vbFalse
               End If
            Else
               ' The sale document gets its own transaction on its own ConexionGL.
               daDocs.BeginTransaccion(DocumentoTemp.ConexionGL)
               If daDocs.SaveDocumentos(Msgerr, Me.CurTipoDocto.Aprobacion) = "1" AndAlso
                  daDocs.SaveProductos(Msgerr) = "1" AndAlso
                  daDocs.SaveFormulas(Msgerr) = "1" AndAlso
                  daDocs.SavePagos(Msgerr) = "1" Then
                  'Inserta Invmov, Invmovprd, multiempresa
                  If Program_Write_Previo(DocumentoTemp, daDocs, vbFalse, Msgerr, vbFalse, False) = vbFalse Then
                     ' A failure on the sale document also undoes the return document written in
                     ' pass 1.
                     daDocs2.RollbackTransaccion()
                     daDocs.RollbackTransaccion()
                     MsgBox(Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                     Return vbFalse
                  End If
                  ' The sale document commits first and the return document second.
                  daDocs.CommitTransaccion()
                  daDocs2.CommitTransaccion()
                  If Me.BNuevo And Correlativo = Me.CurTipoDocto.CorrelativoNuevo Then
                     Me.CurTipoDocto.CorrelativoNuevo = 0
                  End If
                  If SoloExent And FueraDeCaja Then
                     TipoDocto = TipoDoctoTemp
                     CurTipoDocto.TipoDocto = TipoDocto
                  End If
               Else
                  daDocs2.RollbackTransaccion()
                  daDocs.RollbackTransaccion()
                  MsgBox("Error al grabar los datos del documento: " & Msgerr, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                  Return vbFalse
               End If
            End If
         Else
            If y = 2 Then daDocs2.RollbackTransaccion()
            Return vbFalse
         End If
      Next y
      Return True
   End Function

   ''' <summary>
   ''' Builds one "X" per series character of the current TipoDocto: LargoSerie 2 gives "XX", and 0
   ''' gives an empty string.
   ''' </summary>
   Private Function IncrementaSeries() As String

      Dim ret As String
      ret = ""

      For y As Integer = 1 To DbTipoDocto.DBTipoDoctos(TipoDocto).LargoSerie
         ret = ret & "X"
      Next
      Return ret
   End Function

   ''' <summary>
   ''' Returns False as soon as any line has Exento set, which the loaders set on a line that has a
   ''' tax factor of 1 (a taxed line). It returns True when no line does, and also when Productos is empty.
   ''' </summary>
   Public Function SoloExento() As Boolean
      Dim Dproductos As elvavelDocumentoD
      SoloExento = vbFalse
      For Each Dproductos In Productos
         If Dproductos.Exento Then
            Return vbFalse
         End If
      Next
      SoloExento = vbTrue
   End Function

   ''' <summary>
   ''' Holds the last reference that was found: its type, account and number, plus the correlativo
   ''' and account returned for it. Calls repeating the same type, account and number reuse these
   ''' values without a database query.
   ''' </summary>
   Private PTipoDoctoRef As String, PIdCuentaRef As String, PNumeroDoctoRef As String, PCorrelativoRef As Long, PIdCtacteRef As String

   ''' <summary>
   ''' Returns True with rNumero cleared when the current type takes no reference. With NotNull both
   ''' type and number are required; otherwise an empty number is accepted as valid. rNumero is
   ''' passed ByRef and is normalized in place by Format_NumeroDocto, and on success RefCorrelativo
   ''' is set.
   ''' </summary>
   Private Function Valida_Referencia(rTipoDocto As String, ByRef rNumero As String, Optional NotNull As Boolean = vbFalse, Optional IsPostRead As Boolean = vbFalse) As Boolean
      Dim SQL As String
      Dim Table As DataTable
      Dim dr As DataRow
      Dim CtacteId As String
      Dim TipoRef As ElvavelTipoDocumento
      Dim dadoc As New elvavelPOSDA_Documentos

      Try
         If CurTipoDocto.Referencia = "" Then
            rNumero = ""
            Valida_Referencia = vbTrue
            Exit Function
         End If
         If NotNull Then
            If rTipoDocto = "" Or rNumero = "" Then
               MsgBox("Debe ingresar documento de referencia", MsgBoxStyle.Exclamation, NombreAPP)
               Exit Function
            End If
         Else
            If rNumero = "" Then
               Valida_Referencia = vbTrue
               Exit Function
            End If
         End If

         TipoRef = DbTipoDocto.DBTipoDoctos(rTipoDocto)
         With TipoRef
            ' The reference's type class must equal the Referencia the current type requires.
            If .Clase <> CurTipoDocto.Referencia Then
               MsgBox("Tipo de documento de Referencia inválido para este documento", MsgBoxStyle.Exclamation, NombreAPP)
               Exit Function
            End If
            If Not CurTipoDocto.Format_NumeroDocto(CurTipoDocto, rNumero, rNumero, .LargoSerie, .LargoNumero, "") Then
               Exit Function
            End If
            ' For a document that is not the company's own the account id is required. For an own
            ' document CtacteId is never assigned, so it stays Nothing, which VB compares equal to
            ' an empty string in the cache test.
            If Not .DoctoPropio Then
               CtacteId = Me.IdCtacte
               If CtacteId = "" Then
                  MsgBox("Debe ingresar antes el " & StrConv(Me.TipoCtaCte, vbProperCase), MsgBoxStyle.Exclamation, NombreAPP)
                  Exit Function
               End If
            End If
            ' The cache fields are updated only after LoadVerDoctoReferencia finds the document,
            ' so a failed lookup leaves the previous entry in place.
            If rTipoDocto <> PTipoDoctoRef Or CtacteId <> PIdCuentaRef Or rNumero <> PNumeroDoctoRef Then
               dadoc.Documento = Me
               If Not dadoc.LoadVerDoctoReferencia(ConexionGL, CtacteId, rNumero, PCorrelativoRef, PIdCtacteRef) Then
                  MsgBox("Documento de referencia no existe o se encuentra anulado", MsgBoxStyle.Exclamation, NombreAPP)
                  Exit Function
               End If
               PTipoDoctoRef = rTipoDocto
               PIdCuentaRef = CtacteId
               PNumeroDoctoRef = rNumero

            End If
            ' A reference belonging to another account blanks rNumero and the function returns
            ' False.
            If Me.TipoCtaCte = .TipoCtaCte And Me.IdCtacte <> PIdCtacteRef Then
               MsgBox("Documento de referencia pertenece a otro " & StrConv(Me.TipoCtaCte, vbProperCase), MsgBoxStyle.Exclamation, NombreAPP)

               rNumero = ""
               Exit Function
            End If
         End With
         ' The correlativo comes from the cache, whether it was just loaded or reused from an
         ' earlier call.
         Me.RefCorrelativo = PCorrelativoRef
         Valida_Referencia = True
      Catch ex As Exception
         MsgBox("Error al validar documento de referencia" & vbNewLine &
                Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, NombreAPP)
         Exit Function
      End Try
   End Function

End Class
End Namespace
