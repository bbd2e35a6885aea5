' Holds the header fields of a sales or cash document and runs the business checks tied to some of
' those fields when they are assigned. Most properties only read and write a private field.
' Several setters share the swValidaDocto flag: while it is true, Analisis1 to Analisis20,
' ListaPrecio and RefNumero store values without validation or repricing, so that flag has to be
' set before any bulk assignment that should skip those checks. Assigning IdCtacte reads the
' account into FCtacte, refuses blocked or non-current accounts, and then fills Vendedor, Zona and
' ListaPrecio from it, which leads to Update_Precio repricing the detail. Option Compare Text
' makes every string comparison in this file ignore case.
Option Compare Text
#Region "Imports"

Imports ElvavelGeneral
Imports brimeMex
Imports brimeMex.brimeMex
Imports elvavelBLComercialCore

#End Region
Namespace elvavelBLPOSCore
''' <summary>
''' Abstraccion de Documento/Venta/..
''' </summary>
''' <remarks></remarks>
Partial Public Class elvavelDocumento
    Implements Idocumento, IVigencia

#Region "FWk Implementationtion"

#Region "Contabilidad"
    ''' <summary>
    ''' Periodo Libro (Mes-Periodo) a traspasar los datos del Documento
    ''' </summary>
    Public Property PeriodoLibro() As Long Implements Idocumento.PeriodoLibro
        Get
            PeriodoLibro = pPeriodoLibro
        End Get
        Set(ByVal value As Long)
            ' The period is stored exactly as assigned, with no range or format check.
            pPeriodoLibro = value
        End Set
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Formula para VIGENCIA (Para el Total) no si es de Ctacte
    ''' </summary>
    Public Property FormulaVig() As String Implements IVigencia.FormulaVig
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Campos de Relleno para la Formula para VIGENCIA (Para el Total)
    ''' </summary>
    Public Property VarsvigF() As Object Implements IVigencia.VarsvigF
        Get
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    ''' <summary>
    ''' ?? Campos de Relleno para el Producto ??
    ''' </summary>
    Public Property VarsvigP() As Object Implements IVigencia.VarsvigP
        Get
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Indica documento se Imprime con Adjuntos
    ''' </summary>
    Public Property Adjuntos() As Boolean Implements Idocumento.Adjuntos
        Get
            Adjuntos = pAdjuntos
        End Get
        Set(ByVal value As Boolean)
            pAdjuntos = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis() As String Implements Idocumento.Analisis
        Get
            Analisis = pAnalisis
        End Get
        Set(ByVal value As String)
            ' Both branches store the value unchanged, so this free-text field is never checked
            ' against ParamComercial, unlike Analisis1 to Analisis20.
            If swValidaDocto Then
                pAnalisis = value
                Exit Property
            End If
            pAnalisis = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Numerico
    ''' </summary>
    Public Property Analisis1() As String Implements Idocumento.Analisis1
        Get
            Analisis1 = pAnalisis1
        End Get
        Set(ByVal value As String)
            ' While swValidaDocto is set, the value is taken as is, so a document already under
            ' validation is not checked again field by field.
            If swValidaDocto Then
                pAnalisis1 = value
                Exit Property
            End If
            ' The check key is the property's own number prefixed with AnalisisE. If the check
            ' fails, the setter exits without a message and the earlier value stays. For example,
            ' if pAnalisis1 holds a value and a new value fails the AnalisisE1 check, pAnalisis1
            ' keeps the old value.
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE1", value) Then Exit Property
            pAnalisis1 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis10() As String Implements Idocumento.Analisis10
        Get
            Analisis10 = pAnalisis10
        End Get
        Set(ByVal value As String)
            ' The same bypass applies: under swValidaDocto, no type check runs for this field.
            If swValidaDocto Then
                pAnalisis10 = value
                Exit Property
            End If
            ' This uses the same rule as Analisis1, checked under the key AnalisisE10. A rejected
            ' value is dropped silently.
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE10", value) Then Exit Property
            pAnalisis10 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis11() As String Implements Idocumento.Analisis11
        Get
            Analisis11 = pAnalisis11
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis11 = value
                Exit Property
            End If
            ' This is checked under AnalisisE11. The caller gets no result back, so it has to read
            ' Analisis11 again to learn whether the value was accepted.
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE11", value) Then Exit Property
            pAnalisis11 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis12() As String Implements Idocumento.Analisis12
        Get
            Analisis12 = pAnalisis12
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis12 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE12", value) Then Exit Property
            pAnalisis12 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis13() As String Implements Idocumento.Analisis13
        Get
            Analisis13 = pAnalisis13
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis13 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE13", value) Then Exit Property
            pAnalisis13 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis14() As String Implements Idocumento.Analisis14
        Get
            Analisis14 = pAnalisis14
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis14 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE14", value) Then Exit Property
            pAnalisis14 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis15() As String Implements Idocumento.Analisis15
        Get
            Analisis15 = pAnalisis15
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis15 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE15", value) Then Exit Property
            pAnalisis15 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis16() As String Implements Idocumento.Analisis16
        Get
            Analisis16 = pAnalisis16
        End Get
        Set(ByVal value As String)
            ' Under swValidaDocto, any text is stored here, even text that the AnalisisE16 check
            ' would refuse.
            If swValidaDocto Then
                pAnalisis16 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE16", value) Then Exit Property
            pAnalisis16 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis17() As String Implements Idocumento.Analisis17
        Get
            Analisis17 = pAnalisis17
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis17 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE17", value) Then Exit Property
            pAnalisis17 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis18() As String Implements Idocumento.Analisis18
        Get
            Analisis18 = pAnalisis18
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis18 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE18", value) Then Exit Property
            pAnalisis18 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis19() As String Implements Idocumento.Analisis19
        Get
            Analisis19 = pAnalisis19
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis19 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE19", value) Then Exit Property
            pAnalisis19 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Numerico
    ''' </summary>
    Public Property Analisis2() As String Implements Idocumento.Analisis2
        Get
            Analisis2 = pAnalisis2
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis2 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE2", value) Then Exit Property
            pAnalisis2 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Numerico
    ''' </summary>
    Public Property Analisis20() As String Implements Idocumento.Analisis20
        Get
            Analisis20 = pAnalisis20
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis20 = value
                Exit Property
            End If
            ' The key follows the property number, AnalisisE20, and not the position of the
            ' property in this file.
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE20", value) Then Exit Property
            pAnalisis20 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Numerico
    ''' </summary>
    Public Property Analisis3() As String Implements Idocumento.Analisis3
        Get
            Analisis3 = pAnalisis3
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis3 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE3", value) Then Exit Property
            pAnalisis3 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Numerico
    ''' </summary>
    Public Property Analisis4() As String Implements Idocumento.Analisis4
        Get
            Analisis4 = pAnalisis4
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis4 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE4", value) Then Exit Property
            pAnalisis4 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis5() As String Implements Idocumento.Analisis5
        Get
            Analisis5 = pAnalisis5
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis5 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE5", value) Then Exit Property
            pAnalisis5 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis6() As String Implements Idocumento.Analisis6
        Get
            Analisis6 = pAnalisis6
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis6 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE6", value) Then Exit Property
            pAnalisis6 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis7() As String Implements Idocumento.Analisis7
        Get
            Analisis7 = pAnalisis7
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis7 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE7", value) Then Exit Property
            pAnalisis7 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis8() As String Implements Idocumento.Analisis8
        Get
            Analisis8 = pAnalisis8
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis8 = value
                Exit Property
            End If
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE8", value) Then Exit Property
            pAnalisis8 = value
        End Set
    End Property
    ''' <summary>
    ''' Campos Analisis Cabecera Texto
    ''' </summary>
    Public Property Analisis9() As String Implements Idocumento.Analisis9
        Get
            Analisis9 = pAnalisis9
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pAnalisis9 = value
                Exit Property
            End If
            ' This is the last of the numbered analysis fields. It uses the same silent-rejection
            ' rule as the others.
            If Not ParamComercial.ValidarTipoDatoAnalisis("AnalisisE9", value) Then Exit Property
            pAnalisis9 = value
        End Set
    End Property
    ''' <summary>
    ''' Ultimo Estado aplicado a Documento
    ''' </summary>
    Public Property Aprobacion() As String Implements Idocumento.Aprobacion
        Get
            Aprobacion = pAprobacion
        End Get
        Set(ByVal value As String)
            pAprobacion = value
        End Set
    End Property
    ''' <summary>
    ''' Indica Bodega asignado al Documento
    ''' </summary>
    Public Property Bodega() As String Implements Idocumento.Bodega
        Get
            Bodega = pBodega
        End Get
        Set(ByVal value As String)
            pBodega = value
        End Set
    End Property
    ''' <summary>
    '''  Caja 
    ''' </summary>
    Public Property caja() As String Implements brimeMex.brimeMex.Idocumento.caja
        Get
            caja = pcaja
        End Get
        Set(ByVal value As String)
            ' Option Compare Text makes this comparison ignore case. Assigning the same register
            ' code in different case therefore skips Set_CajaT but still stores the new spelling
            ' below.
            If value <> caja Then
                ' A register that Set_CajaT rejects clears the field to an empty string instead of
                ' keeping the previous register, so callers must read caja afterwards to see the
                ' outcome.
                If Not Set_CajaT(value) Then
                    pcaja = ""
                    Exit Property
                End If
            End If
            ' This line is reached when the code matches the current one or when Set_CajaT
            ' accepted the new one.
            pcaja = value
        End Set
    End Property

    ''' <summary>
    ''' Caja Origen, si es Interfaz (sincronia desde caja) normalmente sera la caja destino, sino la central
    ''' </summary>
    Public Property CajaOrigen() As String Implements Idocumento.CajaOrigen
        Get
            Return pCajaOrigen
        End Get
        Set(ByVal value As String)
            pCajaOrigen = value
        End Set
    End Property

    ''' <summary>
    ''' Campo que indica a que comprobante se centraliza el documento
    ''' </summary>
    Public Property centraliza() As String Implements Idocumento.centraliza
        Get
            centraliza = pcentraliza
        End Get
        Set(ByVal value As String)
            pcentraliza = value
        End Set
    End Property
    ''' <summary>
    ''' Indica centro de Costo
    ''' </summary>
    Public Property CentroCosto() As String Implements Idocumento.CentroCosto
        Get
            CentroCosto = pCentroCosto
        End Get
        Set(ByVal value As String)
            pCentroCosto = value
        End Set
    End Property
    ''' <summary>
    ''' Ciudad
    ''' </summary>
    Public Property Ciudad() As String Implements Idocumento.Ciudad
        Get
            Ciudad = pCiudad
        End Get
        Set(ByVal value As String)
            pCiudad = value
        End Set
    End Property
    ''' <summary>
    ''' Codigo Local
    ''' </summary>
    Public Property CodLocal() As String Implements Idocumento.CodLocal
        Get
            CodLocal = pCodLocal
        End Get
        Set(ByVal value As String)
            pCodLocal = value
        End Set
    End Property
    ''' <summary>
    ''' Comentario (Menasaje Cuerpo del Doc)
    ''' </summary>
    Public Property Comentario() As String Implements Idocumento.Comentario
        Get
            Comentario = pComentario
        End Get
        Set(ByVal value As String)
            ' Only the first 1020 characters are kept. For example, a 1500-character comment is
            ' stored as its first 1020 characters, while shorter text is kept whole.
            value = Left(value, 1020)
            pComentario = value
        End Set
    End Property

    ''' <summary>
    ''' Comuna
    ''' </summary>

    Public Property comuna() As String Implements Idocumento.Comuna
        Get
            comuna = pcomuna
        End Get
        Set(ByVal value As String)
            pcomuna = value
        End Set
    End Property
    ''' <summary>
    ''' Contacto
    ''' </summary>
    Public Property Contacto() As String Implements Idocumento.Contacto
        Get
            Contacto = pContacto
        End Get
        Set(ByVal value As String)
            pContacto = value
        End Set
    End Property
    ''' <summary>
    ''' Costeo del Documento
    ''' </summary>
    Public Property Costeo() As String Implements Idocumento.Costeo
        Get
            Costeo = pCosteo
        End Get
        Set(ByVal value As String)
            pCosteo = value
        End Set
    End Property
    ''' <summary>
    ''' Cliente
    ''' </summary>
    Public Property ctacte() As String Implements Idocumento.CtaCte
        Get
            ctacte = pctacte
        End Get
        Set(ByVal value As String)
            pctacte = value
        End Set
    End Property
    ''' <summary>
    ''' Direccion
    ''' </summary>
    Public Property Direccion() As String Implements Idocumento.Direccion
        Get
            Direccion = pDireccion
        End Get
        Set(ByVal value As String)
            pDireccion = value
        End Set
    End Property
    ''' <summary>
    ''' Donacion (Cliente Dona al Terminar Documento)
    ''' </summary>
    Public Property Donacion() As Double Implements Idocumento.Donacion
        Get
            Donacion = pDonacion
        End Get
        Set(ByVal value As Double)
            pDonacion = value
        End Set
    End Property
    ''' <summary>
    ''' Indica Documento Emitido
    ''' </summary>
    Public Property Emision() As Boolean Implements Idocumento.Emision
        Get
            ' This flag is stored separately from Emitido, and setting one does not change the
            ' other.
            Emision = pEmision
        End Get
        Set(ByVal value As Boolean)
            pEmision = value
        End Set
    End Property
    ''' <summary>
    ''' Indica documento ha sido emitido
    ''' </summary>
    Public Property Emitido() As Boolean Implements Idocumento.Emitido
        Get
            Emitido = pEmitido
        End Get
        Set(ByVal value As Boolean)
            pEmitido = value
        End Set
    End Property
    ''' <summary>
    ''' Estado Direccion
    ''' </summary>
    Public Property EstadoDir() As String Implements Idocumento.EstadoDir
        Get
            EstadoDir = pEstadoDir
        End Get
        Set(ByVal value As String)
            pEstadoDir = value
        End Set
    End Property

#Region "Factores"

    ''' <summary>
    ''' Factor que afecta a la ctacte o terceros y caja, Referente a Cajas TipoDoctoCaja 
    ''' Factor que afecta a la caja, el saldo no lleva lo mismo que la CtaCte y puede tener otros factores
    ''' Hay casos de documentos de ingresos a caja que no afectan al cliente directamente
    ''' ej. cliente cancela saldo con otro docto de caja que no es cliente
    ''' </summary>
    Public Property FactorMonto() As Long Implements Idocumento.FactorMonto
        Get
            FactorMonto = pFactorMonto
        End Get
        Set(ByVal value As Long)
            ' No sign or range check is done here; the factor is kept exactly as assigned.
            pFactorMonto = value
        End Set
    End Property
    ''' <summary>
    ''' Determina si Documento Afecta o no al Inventario Fisico y en que sentido
    ''' </summary>
    Public Property FactorInventario() As Long Implements Idocumento.FactorInventario
        Get
            FactorInventario = pFactorInventario
        End Get
        Set(ByVal value As Long)
            pFactorInventario = value
        End Set
    End Property
    ''' <summary>
    ''' Determina si Documento Afecta Inventario Proyectado
    ''' </summary>
    Public Property FactorInventarioProyectado() As Long Implements Idocumento.FactorInventarioProyectado
        Get
            FactorInventarioProyectado = pFactorInventarioProyectado
        End Get
        Set(ByVal value As Long)
            pFactorInventarioProyectado = value
        End Set
    End Property
    ''' <summary>
    ''' Afecta o no a disponibilidad que se proyecta un Documento en el Inventario
    ''' </summary>
    Public Property FactorMontoProyectado() As Long Implements Idocumento.FactorMontoProyectado
        Get
            FactorMontoProyectado = pFactorMontoProyectado
        End Get
        Set(ByVal value As Long)
            pFactorMontoProyectado = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Fecha Comprobante
    ''' </summary>
    Public Property FechaComprobante() As Date Implements Idocumento.FechaComprobante
        Get
            FechaComprobante = pFechaComprobante
        End Get
        Set(ByVal value As Date)
            pFechaComprobante = value
        End Set
    End Property
    ''' <summary>
    ''' Ultima Fecha de Modificacion del Estado
    ''' </summary>
    Public Property FechaEstado() As Date Implements Idocumento.FechaEstado
        Get
            FechaEstado = pFechaEstado
        End Get
        Set(ByVal value As Date)
            pFechaEstado = value
        End Set
    End Property
    ''' <summary>
    ''' Fecha Original del Movimiento
    ''' </summary>
    Public Property FechaModif() As DateTime Implements Idocumento.FechaModif
        Get
            FechaModif = pFechaModif
        End Get
        Set(ByVal value As DateTime)
            pFechaModif = value
        End Set
    End Property
    ''' <summary>
    ''' Ultima Fecha de Modificacion
    ''' </summary>
    Public Property FechaUModif() As DateTime Implements Idocumento.FechaUModif
        Get
            FechaUModif = pFechaUModif
        End Get
        Set(ByVal value As DateTime)
            pFechaUModif = value
        End Set
    End Property
    ''' <summary>
    ''' Glosa incluye los argumentos, ej: Ventas Documento:33 Numero 2010-00002
    ''' </summary>
    Public Property Glosa() As String Implements Idocumento.Glosa
        Get
            Glosa = pGlosa
        End Get
        Set(ByVal value As String)
            pGlosa = value
        End Set
    End Property
    ''' <summary>
    ''' Funciona solo si CtaCtes por LOCAL y solo se indica el IdCtaCte asociado al documento
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IdCtacte() As String Implements Idocumento.IdCtacte
        Get
            IdCtacte = pIdCtacte
        End Get
        Set(ByVal value As String)

            ' en este llamado poseemos limpios los valores vigencia externos
            Dim uIdCta As Object
            ' FuncGeneral.Text2Vb turns the incoming text into uIdCta, using the arguments 8 and
            ' 20, and the result is then upper-cased. The comparisons below use this converted
            ' form, while the raw value is what ends up stored.
            FuncGeneral.Text2Vb(value, 8, uIdCta, 20)
            Dim ListaPrecioIDN As Long, ListaPrecioNetoN As Boolean
            uIdCta = UCase(uIdCta)
            ' FCtacte receives the commercial parameters, the general parameters and a reference
            ' back to this document before any read, because LeerCtaCte and LeerSiManejaProdCtacte
            ' are called on it next.
            FCtacte.paramC = ParamComercial : FCtacte.ParamG = ParamG : FCtacte.Documento = Me
            ' A stored id of Nothing counts as empty here. The read and the status checks run only
            ' when the id actually changes. Assigning the same id again skips them but still
            ' reapplies the seller, zone and price-list steps further down.
            If uIdCta <> IIf(IsNothing(pIdCtacte), "", pIdCtacte) Then
                If uIdCta = "" Then
                    ' Clearing the account still calls LeerCtaCte with an empty id. Its result is
                    ' not checked, and the stored id then becomes the empty value.
                    FCtacte.LeerCtaCte("", False, FCtacte, ParamG.ModoCtaCte, CurTipoDocto.TipoCtaCte)     'Se Agrego el TipocTacte para Filtrar por Cada Tipo de Cliente
                Else
                    ' The second argument is true only when the id differs from Save_IdCtaCte. If
                    ' the read fails, the setter exits before storing, so pIdCtacte keeps the
                    ' previous account.
                    If Not FCtacte.LeerCtaCte(uIdCta, uIdCta <> Save_IdCtaCte, FCtacte, ParamG.ModoCtaCte, CurTipoDocto.TipoCtaCte) Then 'Se Agrego el TipocTacte para Filtrar por Cada Tipo de Cliente
                        Exit Property
                    Else
                        ' ManejaProdCtacte is refreshed only after a successful read of a
                        ' non-empty id.
                        ManejaProdCtacte = FCtacte.LeerSiManejaProdCtacte(uIdCta, FCtacte)
                    End If
                End If
                ' The raw value is stored, not the converted uIdCta.
                pIdCtacte = value
                ' In read-only account mode, the setter stops right after storing. Blocked or
                ' non-current accounts are then accepted, and no seller, zone or price list is
                ' derived from the account.
                If PSwSoloLecturaCtacte Then Exit Property
                If uIdCta = "" Then Exit Property
                ' Status B is refused unless ParamG.ClientesBloqueados allows it. A refusal shows
                ' the blocking note and clears the id. Nothing here reloads FCtacte, so it still
                ' holds the refused account's data.
                If FCtacte.Vigencia = "B" Then
                    If Not ParamG.ClientesBloqueados Then
                        MsgBox("Cliente se encuentra bloqueado." & vbCr & FCtacte.ComenBloqueo, MsgBoxStyle.Exclamation, NombreAPP)
                        pIdCtacte = ""
                        Exit Property
                    End If
                End If
                ' Status N is refused in every case, whatever ParamG says.
                If FCtacte.Vigencia = "N" Then
                    MsgBox("Cliente no está vigente", MsgBoxStyle.Exclamation, NombreAPP)
                    pIdCtacte = ""
                    Exit Property
                End If
            End If

            ' This line is reached both after a change and when the same id is assigned again. An
            ' empty id leaves nothing to derive.
            If uIdCta = "" Then
                Exit Property
            End If

            ' An account with no rut stops the derivations here, leaving seller, zone and price
            ' list as they were.
            If FCtacte.rut Is Nothing Then Exit Property

            ' When the document type enables the seller field, the account's executive replaces a
            ' different current seller only if Validate_TabCod accepts it; otherwise the
            ' register's seller is used. For example, if Vendedor is A and Ejecutivo is B,
            ' Vendedor becomes B when B is valid and CurCajaPOS.Vendedor when it is not. When the
            ' field is not enabled, the register's seller fills only an empty Vendedor.
            If CurTipoDocto.DatosDocto() Then
                If CurTipoDocto.Vendedor Then
                    ' An account without an executive leaves Vendedor unchanged, as does an
                    ' executive equal to the current seller.
                    If Len(FCtacte.Ejecutivo) <> 0 And Vendedor <> FCtacte.Ejecutivo Then
                        If Me.Validate_TabCod(FCtacte.Ejecutivo, CurTipoDocto.Vendedor, "Vendedor", 0, True, False) Then 'Vendedor
                            Vendedor = FCtacte.Ejecutivo
                        Else
                            Vendedor = CurCajaPOS.Vendedor
                        End If
                    End If
                ElseIf Vendedor = "" Then
                    Vendedor = CurCajaPOS.Vendedor
                End If
            End If
            ' The zone follows the account in the same way. A zone that fails Validate_TabCod
            ' leaves Zona unchanged instead of falling back to another source.
            If CurTipoDocto.DatosDocto() Then
                If CurTipoDocto.Zona Then
                    If Len(FCtacte.Zona) <> 0 And Zona <> FCtacte.Zona Then
                        If Me.Validate_TabCod(FCtacte.Zona, CurTipoDocto.Zona, "Zona", 0, True, False) Then
                            Zona = FCtacte.Zona
                        End If
                    End If
                End If
            End If

            ' This price-list block runs when the document already has a list, the account has
            ' one, or SysModifPrecio is False. The document's own list wins, and the account's
            ' list only fills an empty one. For example, if the document has no list and the
            ' account has L1 in force on Fecha, ListaPrecio becomes L1 and the detail is repriced.
            If CurTipoDocto.DatosDocto() Then
                If CurTipoDocto.ListaPrecio Then
                    If ListaPrecio <> "" Or Len(FCtacte.LPrecio) <> 0 Or SysModifPrecio = False Then
                        If ListaPrecio = "" Then
                            ' Assigning through the ListaPrecio property can already reprice the
                            ' detail, because that setter calls Update_Precio on a change unless
                            ' swValidaDocto is set.
                            ListaPrecio = FCtacte.LPrecio
                        End If
                        ' The lookup checks the document's list, ListaPrecio, as of Fecha. If
                        ' that list is not in force, both the account's list and the document's
                        ' list are cleared. The message appears only when the document had a list.
                        If Not LPrecio_Find(Fecha, ListaPrecio, ListaPrecioIDN, ListaPrecioNetoN) Then
                            If Len(ListaPrecio) <> 0 Then
                                MsgBox("La lista de precios '" & ListaPrecio & "' a aplicar no está vigente", MsgBoxStyle.Information)
                            End If
                            FCtacte.LPrecio = ""
                            ListaPrecio = ""
                        Else
                            If ListaPrecio <> "" Then
                                ' The list id and the net flag are taken from the LPrecio_Find
                                ' results before the explicit repricing call.
                                ListaPrecioID = ListaPrecioIDN
                                ListaPrecioNeto = ListaPrecioNetoN
                                Update_Precio(False, True, False, False)  'Actualizar Precio del Detalle
                            ElseIf Len(FCtacte.LPrecio) <> 0 Then
                                ListaPrecio = FCtacte.LPrecio
                                ListaPrecioID = ListaPrecioIDN
                                ListaPrecioNeto = ListaPrecioNetoN
                                Update_Precio(False, True, False, False)
                            End If
                        End If
                    End If

                End If
            Else
                ' The same price-list rules apply to document types without DatosDocto, with two
                ' extra steps: a list of Nothing becomes an empty string first, and an account
                ' with no list of its own takes the document's list.
                If CurTipoDocto.ListaPrecio Then
                    If ListaPrecio = Nothing Then ListaPrecio = ""
                    If ListaPrecio <> "" Or Len(FCtacte.LPrecio) <> 0 Or SysModifPrecio = False Then
                        If ListaPrecio = "" Then
                            ListaPrecio = FCtacte.LPrecio
                        End If
                        ' After this, FCtacte.LPrecio matches the document's list when the account
                        ' had none. A failed lookup below clears both again.
                        If FCtacte.LPrecio = "" Then
                            FCtacte.LPrecio = ListaPrecio
                        End If
                        ' The lookup again checks the chosen list as of Fecha. A list not in force
                        ' is reported only when one was set, and it is then cleared from both the
                        ' account and the document.
                        If Not LPrecio_Find(Fecha, ListaPrecio, ListaPrecioIDN, ListaPrecioNetoN) Then
                            If Len(ListaPrecio) <> 0 Then
                                MsgBox("La lista de precios '" & ListaPrecio & "' a aplicar no está vigente", MsgBoxStyle.Information)
                            End If
                            FCtacte.LPrecio = ""
                            ListaPrecio = ""
                        Else
                            If ListaPrecio <> "" Then
                                ListaPrecioID = ListaPrecioIDN
                                ListaPrecioNeto = ListaPrecioNetoN
                                Update_Precio(False, True, False, False)  'Actualizar Precio del Detalle
                            ElseIf Len(FCtacte.LPrecio) <> 0 Then
                                ListaPrecio = FCtacte.LPrecio
                                ListaPrecioID = ListaPrecioIDN
                                ListaPrecioNeto = ListaPrecioNetoN
                                Update_Precio(False, True, False, False)
                            End If
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    Public Property IdMovCaja() As Double Implements Idocumento.IdMovCaja
        Get
            IdMovCaja = pIdMovCaja
        End Get
        Set(ByVal value As Double)
            pIdMovCaja = value
        End Set
    End Property

    ''' <summary>
    ''' An empty value is stored without repricing. A different non-empty code, compared
    ''' case-insensitively, is stored and, unless swValidaDocto is set, reprices the detail through
    ''' Update_Precio. Assigning the same code again does nothing, not even a change of case.
    ''' ListaPrecioID and ListaPrecioNeto are not set here; the IdCtacte setter sets them from its
    ''' own lookup.
    ''' </summary>
    Public Property ListaPrecio() As String Implements Idocumento.ListaPrecio
        Get
            Return pListaPrecio
        End Get
        Set(ByVal value As String)
            Dim ListaPrecioID As Long, ListaPrecioNeto As Boolean
            ' This test is also true for Nothing, because VB string comparison treats Nothing as
            ' an empty string.
            If value = "" Then
                pListaPrecio = value
                Exit Property
            End If
            If value <> pListaPrecio Then
                pListaPrecio = value
                ' The repricing call is skipped while swValidaDocto is set, so the new list code
                ' is stored without touching the detail prices.
                If Not swValidaDocto Then Update_Precio(False, True, False, False)
            End If
        End Set
    End Property
    Public Property Neto() As Double Implements Idocumento.Neto
        Get
            Neto = pNeto
        End Get
        Set(ByVal value As Double)
            pNeto = value
        End Set
    End Property
    Public Property NetoBimoneda() As Double Implements Idocumento.NetoBimoneda
        Get
            NetoBimoneda = pNetoBimoneda
        End Get
        Set(ByVal value As Double)
            pNetoBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' Neto Ingresos (Documentos de Caja no ingresos a Caja Sino Ventas del Negocio...)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NetoIngreso() As Double Implements Idocumento.NetoIngreso
        Get
            NetoIngreso = pNetoIngreso
        End Get
        Set(ByVal value As Double)
            pNetoIngreso = value
        End Set
    End Property

    ''' <summary>
    ''' Numero Comprobante (Valores Posibles: 0, >0 )
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NroComprobante() As Double Implements Idocumento.NroComprobante
        Get
            Return pNroComprobante
        End Get
        Set(ByVal value As Double)
            pNroComprobante = value
        End Set
    End Property
    Public Property PagoDocto() As Double Implements Idocumento.PagoDocto
        Get
            PagoDocto = pPagoDocto
        End Get
        Set(ByVal value As Double)
            pPagoDocto = value
        End Set
    End Property
    ''' <summary>
    ''' pais
    ''' </summary>
    Public Property pais() As String Implements Idocumento.Pais
        Get
            pais = ppais
        End Get
        Set(ByVal Value As String)
            ppais = Value
        End Set
    End Property
    Public Property ParidadBimoneda() As Double Implements Idocumento.ParidadBimoneda
        Get
            ParidadBimoneda = pParidadBimoneda
        End Get
        Set(ByVal value As Double)
            pParidadBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' Porcentaje de Asignacion (Cursado ya aplicado)
    ''' ??Simbolos %
    ''' </summary>

    Public Property PorcentajeAsignado() As Double Implements Idocumento.PorcentajeAsignado
        Get
            PorcentajeAsignado = pPorcentajeAsignado
        End Get
        Set(ByVal value As Double)
            pPorcentajeAsignado = value
        End Set
    End Property
    Public Property RefCorrelativo() As Double Implements Idocumento.RefCorrelativo
        Get
            RefCorrelativo = pRefCorrelativo
        End Get
        Set(ByVal value As Double)
            pRefCorrelativo = value
        End Set
    End Property
    ''' <summary>
    ''' Referencia Numero Externo
    ''' </summary>

    Public Property ReferenciaExterna() As String Implements Idocumento.ReferenciaExterna
        Get
            ReferenciaExterna = pReferenciaExterna
        End Get
        Set(ByVal value As String)
            pReferenciaExterna = value
        End Set
    End Property
    ''' <summary>
    ''' Referencia Numero
    ''' </summary>
    Public Property RefNumero() As String Implements Idocumento.RefNumero
        Get
            RefNumero = pRefNumero
        End Get
        Set(ByVal value As String)
            Dim tvalue As String
            ' While swValidaDocto is set, any value, including an empty one, is stored directly.
            If swValidaDocto Then pRefNumero = value : Exit Property
            ' Outside that mode, an empty value or the current value is ignored, so RefNumero
            ' cannot be cleared through this setter. Only a new non-empty reference goes on to
            ' validation.
            If pRefNumero <> value And value <> "" Then
                tvalue = value
                ' Valida_Referencia checks the reference against RefTipoDocto. On failure, the
                ' previous reference stays. The copy tvalue that was handed to the check, not
                ' value, is what gets stored.
                If Not Valida_Referencia(RefTipoDocto, tvalue, False, False) Then Exit Property
                pRefNumero = tvalue
            End If
        End Set
    End Property

End Class


End Namespace
