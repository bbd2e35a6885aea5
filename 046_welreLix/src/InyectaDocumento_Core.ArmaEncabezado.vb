' Copies the header of one document from an XML node into a GenDocumento object, one child element
' per member, reading each element's InnerText through SelectSingleNode with the E-prefixed path
' constants. For many elements an exactly empty text is replaced by 0, and for some date-named
' ones by the text "01/01/1900"; every other value is handed to the member as read, and any
' conversion is left to the assignment. Before each read inside the Try, the path constant is
' stored in Campo. If a lookup or assignment throws, the Catch can then name the element through
' Advertencias.ErroresXML and append that message to MensajeProceso. The method returns 1 both on
' success and after a caught failure, so the caller sees a failure only through MensajeProceso and
' a partly filled object.
Imports ElvavelPAccesoDatos
Imports System.xml
Imports DraviFen.Documentos
Imports DraviFen.Comercial
Partial Public Class InyectaDocumento_Core

    ''' <summary>
    ''' Fills oGen_Documento from the child elements of XNode and returns 1. The parameter itself is
    ''' never reassigned: only its members and its TextValue entries are set, in the fixed order
    ''' below. Nothing is cleared beforehand, so a member whose element is never reached keeps
    ''' whatever value the object already held. Empresa, TipoDocto and Correlativo are read first
    ''' and outside the Try; every later element is read inside it, so the two groups fail in
    ''' different ways.
    ''' </summary>
    Private Function ArmaEncabezado(ByRef oGen_Documento As GenDocumento, ByVal XNode As XmlNode) As Integer
        ' Holds the path constant of the element being read, so the Catch can name the element
        ' that caused the exception; the first statement of the Try sets it, so it always has a
        ' value when the Catch uses it.
        Dim Campo As String
        ' These three reads sit outside the Try. A missing element here makes SelectSingleNode
        ' return Nothing and the InnerText access throw, and that exception leaves the method
        ' instead of becoming a message in MensajeProceso. Correlativo has to succeed here,
        ' because the Catch reads the same element again to identify the document in its warning.
        oGen_Documento.Empresa = XNode.SelectSingleNode(EEmpresa).InnerText
        oGen_Documento.TipoDocto = XNode.SelectSingleNode(ETipoDocto).InnerText
        oGen_Documento.Correlativo = XNode.SelectSingleNode(ECorrelativo).InnerText
        ' From here on every element must exist under XNode, even if empty. An absent one makes
        ' SelectSingleNode return Nothing, the InnerText access throws, and control jumps to the
        ' Catch with Campo naming it; the reads after it are then skipped.
        Try
            ' Each pair below sets Campo before the read it guards. A new field added without its
            ' own Campo line, or with it after the read, would be reported under the name of the
            ' previous element.
            Campo = ECtaCte
            oGen_Documento.CtaCte = XNode.SelectSingleNode(ECtaCte).InnerText
            Campo = ENumero
            oGen_Documento.Numero = XNode.SelectSingleNode(ENumero).InnerText
            Campo = EFecha
            oGen_Documento.Fecha = XNode.SelectSingleNode(EFecha).InnerText
            Campo = EProveedor
            oGen_Documento.Proveedor = XNode.SelectSingleNode(EProveedor).InnerText
            Campo = ECliente
            oGen_Documento.Cliente = XNode.SelectSingleNode(ECliente).InnerText
            Campo = EBodega
            oGen_Documento.Bodega = XNode.SelectSingleNode(EBodega).InnerText
            Campo = EBodega2
            oGen_Documento.Bodega2 = XNode.SelectSingleNode(EBodega2).InnerText
            Campo = ELocal
            oGen_Documento.Local = XNode.SelectSingleNode(ELocal).InnerText
            Campo = EComprador
            oGen_Documento.Comprador = XNode.SelectSingleNode(EComprador).InnerText
            Campo = EVendedor
            oGen_Documento.Vendedor = XNode.SelectSingleNode(EVendedor).InnerText
            Campo = ECentroCosto
            oGen_Documento.CentroCosto = XNode.SelectSingleNode(ECentroCosto).InnerText
            Campo = EFechaVcto
            oGen_Documento.FechaVcto = XNode.SelectSingleNode(EFechaVcto).InnerText
            Campo = EListaPrecio
            oGen_Documento.ListaPrecio = XNode.SelectSingleNode(EListaPrecio).InnerText
            Campo = EAnalisis
            oGen_Documento.Analisis = XNode.SelectSingleNode(EAnalisis).InnerText
            Campo = EZona
            oGen_Documento.zona = XNode.SelectSingleNode(EZona).InnerText
            Campo = ETipoCta
            ' TipoCtaCte is assigned here from ETipoCta and again further down from ETipoCtaCte;
            ' when both reads succeed, the later value is the one left in the object.
            oGen_Documento.TipoCtaCte = XNode.SelectSingleNode(ETipoCta).InnerText
            Campo = EMoneda
            oGen_Documento.Moneda = XNode.SelectSingleNode(EMoneda).InnerText
            Campo = EParidad
            ' IIf evaluates all of its arguments before choosing, so the element is looked up
            ' twice: once for the test and once for the false branch. The path constant therefore
            ' appears twice on each such line, and both copies must be changed together. Only an
            ' exactly empty text becomes 0; a whitespace-only text such as " " is not equal to ""
            ' and is passed through unchanged, like any non-empty value.
            oGen_Documento.Paridad = IIf(XNode.SelectSingleNode(EParidad).InnerText = "", 0, XNode.SelectSingleNode(EParidad).InnerText)
            Campo = ERefTipoDocto
            oGen_Documento.RefTipodocto = XNode.SelectSingleNode(ERefTipoDocto).InnerText
            Campo = ERefCorrelativo
            oGen_Documento.RefCorrelativo = IIf(XNode.SelectSingleNode(ERefCorrelativo).InnerText = "", 0, XNode.SelectSingleNode(ERefCorrelativo).InnerText)
            Campo = EReferenciaExterna
            oGen_Documento.ReferenciaExterna = XNode.SelectSingleNode(EReferenciaExterna).InnerText
            Campo = ENeto
            ' The amounts from Neto to TotalIngreso follow the same empty-to-0 rule. If the member
            ' cannot take the text, the assignment throws and the warning names the element just
            ' stored in Campo.
            oGen_Documento.Neto = IIf(XNode.SelectSingleNode(ENeto).InnerText = "", 0, XNode.SelectSingleNode(ENeto).InnerText)
            Campo = ESubTotal
            oGen_Documento.Subtotal = IIf(XNode.SelectSingleNode(ESubTotal).InnerText = "", 0, XNode.SelectSingleNode(ESubTotal).InnerText)
            Campo = ETotal
            oGen_Documento.Total = IIf(XNode.SelectSingleNode(ETotal).InnerText = "", 0, XNode.SelectSingleNode(ETotal).InnerText)
            Campo = ENetoIngreso
            oGen_Documento.NetoIngreso = IIf(XNode.SelectSingleNode(ENetoIngreso).InnerText = "", 0, XNode.SelectSingleNode(ENetoIngreso).InnerText)
            Campo = ESubTotalIngreso
            oGen_Documento.SubTotalIngreso = IIf(XNode.SelectSingleNode(ESubTotalIngreso).InnerText = "", 0, XNode.SelectSingleNode(ESubTotalIngreso).InnerText)
            Campo = ETotalIngreso
            oGen_Documento.TotalIngreso = IIf(XNode.SelectSingleNode(ETotalIngreso).InnerText = "", 0, XNode.SelectSingleNode(ETotalIngreso).InnerText)
            Campo = ECentraliza
            oGen_Documento.Centraliza = XNode.SelectSingleNode(ECentraliza).InnerText
            Campo = EValoriza
            oGen_Documento.Valoriza = XNode.SelectSingleNode(EValoriza).InnerText
            Campo = ECosteo
            oGen_Documento.costeo = XNode.SelectSingleNode(ECosteo).InnerText
            Campo = EAprobacion
            oGen_Documento.Aprobacion = XNode.SelectSingleNode(EAprobacion).InnerText
            Campo = ETipoComprobante
            oGen_Documento.TipoComprobante = XNode.SelectSingleNode(ETipoComprobante).InnerText
            Campo = ENroComprobante
            oGen_Documento.NroComprobante = IIf(XNode.SelectSingleNode(ENroComprobante).InnerText = "", 0, XNode.SelectSingleNode(ENroComprobante).InnerText)
            Campo = EFechaComprobante
            ' Dates use a different default: an empty text becomes the string "01/01/1900" rather
            ' than 0, and that string is then assigned like any other text. FechaEstado,
            ' FechaModif, FechaUModif, FechaCierre and FechaAprueba use the same default, while
            ' Fecha and FechaVcto, read earlier, get no default and receive their text as is.
            oGen_Documento.FechaComprobante = IIf(XNode.SelectSingleNode(EFechaComprobante).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaComprobante).InnerText)
            Campo = EPeriodoLibro
            oGen_Documento.PeriodoLibro = IIf(XNode.SelectSingleNode(EPeriodoLibro).InnerText = "", 0, XNode.SelectSingleNode(EPeriodoLibro).InnerText)
            Campo = EFactorMonto
            oGen_Documento.FactorMonto = IIf(XNode.SelectSingleNode(EFactorMonto).InnerText = "", 0, XNode.SelectSingleNode(EFactorMonto).InnerText)
            Campo = EFactorMontoProyectado
            oGen_Documento.FactorMontoProyectado = IIf(XNode.SelectSingleNode(EFactorMontoProyectado).InnerText = "", 0, XNode.SelectSingleNode(EFactorMontoProyectado).InnerText)
            Campo = ETipoCtaCte
            ' This second read of TipoCtaCte replaces the value taken from ETipoCta earlier; if
            ' this element is missing, the Catch fires and the earlier value stays in the object.
            oGen_Documento.TipoCtaCte = XNode.SelectSingleNode(ETipoCtaCte).InnerText
            Campo = EIdCtaCte
            oGen_Documento.IdCtaCte = XNode.SelectSingleNode(EIdCtaCte).InnerText
            Campo = EGlosa
            oGen_Documento.Glosa = XNode.SelectSingleNode(EGlosa).InnerText
            Campo = EComentario1
            oGen_Documento.Comentario1 = XNode.SelectSingleNode(EComentario1).InnerText
            Campo = EComentario2
            oGen_Documento.Comentario2 = XNode.SelectSingleNode(EComentario2).InnerText
            Campo = EComentario3
            oGen_Documento.Comentario3 = XNode.SelectSingleNode(EComentario3).InnerText
            Campo = EComentario4
            oGen_Documento.Comentario4 = XNode.SelectSingleNode(EComentario4).InnerText
            Campo = EEstado
            oGen_Documento.Estado = XNode.SelectSingleNode(EEstado).InnerText
            Campo = EFechaEstado
            oGen_Documento.FechaEstado = IIf(XNode.SelectSingleNode(EFechaEstado).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaEstado).InnerText)
            Campo = ENroMensaje
            oGen_Documento.NroMensaje = IIf(XNode.SelectSingleNode(ENroMensaje).InnerText = "", 0, XNode.SelectSingleNode(ENroMensaje).InnerText)
            Campo = EVigencia
            oGen_Documento.Vigencia = XNode.SelectSingleNode(EVigencia).InnerText
            Campo = EEmitido
            oGen_Documento.Emitido = XNode.SelectSingleNode(EEmitido).InnerText
            Campo = EPorcentajeAsignado
            oGen_Documento.PorcentajeAsignado = IIf(XNode.SelectSingleNode(EPorcentajeAsignado).InnerText = "", 0, XNode.SelectSingleNode(EPorcentajeAsignado).InnerText)
            Campo = EAdjuntos
            oGen_Documento.Adjuntos = XNode.SelectSingleNode(EAdjuntos).InnerText
            Campo = EDireccion
            oGen_Documento.direccion = XNode.SelectSingleNode(EDireccion).InnerText
            Campo = ECiudad
            oGen_Documento.Ciudad = XNode.SelectSingleNode(ECiudad).InnerText
            Campo = EComuna
            oGen_Documento.comuna = XNode.SelectSingleNode(EComuna).InnerText
            Campo = EEstadoDir
            oGen_Documento.EstadoDir = XNode.SelectSingleNode(EEstadoDir).InnerText
            Campo = EPais
            oGen_Documento.Pais = XNode.SelectSingleNode(EPais).InnerText
            Campo = EContacto
            oGen_Documento.Contacto = XNode.SelectSingleNode(EContacto).InnerText
            Campo = EFechaModif
            oGen_Documento.FechaModif = IIf(XNode.SelectSingleNode(EFechaModif).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaModif).InnerText)
            Campo = EFechaUModif
            oGen_Documento.FechaUModif = IIf(XNode.SelectSingleNode(EFechaUModif).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaUModif).InnerText)
            Campo = EUsuarioModif
            oGen_Documento.UsuarioModif = XNode.SelectSingleNode(EUsuarioModif).InnerText
            Campo = EComisionCantidad
            oGen_Documento.ComisionCantidad = IIf(XNode.SelectSingleNode(EComisionCantidad).InnerText = "", 0, XNode.SelectSingleNode(EComisionCantidad).InnerText)
            Campo = EComisionLPrecio
            oGen_Documento.comisionLPrecio = IIf(XNode.SelectSingleNode(EComisionLPrecio).InnerText = "", 0, XNode.SelectSingleNode(EComisionLPrecio).InnerText)
            Campo = EComisionMonto
            oGen_Documento.ComisionMonto = IIf(XNode.SelectSingleNode(EComisionMonto).InnerText = "", 0, XNode.SelectSingleNode(EComisionMonto).InnerText)
            Campo = EHora
            oGen_Documento.Hora = XNode.SelectSingleNode(EHora).InnerText
            Campo = ECaja
            oGen_Documento.Caja = XNode.SelectSingleNode(ECaja).InnerText
            Campo = EPago
            oGen_Documento.Pago = IIf(XNode.SelectSingleNode(EPago).InnerText = "", 0, XNode.SelectSingleNode(EPago).InnerText)
            Campo = EDonacion
            oGen_Documento.Donacion = IIf(XNode.SelectSingleNode(EDonacion).InnerText = "", 0, XNode.SelectSingleNode(EDonacion).InnerText)
            Campo = EIdApertura
            oGen_Documento.IdApertura = IIf(XNode.SelectSingleNode(EIdApertura).InnerText = "", 0, XNode.SelectSingleNode(EIdApertura).InnerText)
            Campo = EDrCondPago
            oGen_Documento.DrCondPago = IIf(XNode.SelectSingleNode(EDrCondPago).InnerText = "", 0, XNode.SelectSingleNode(EDrCondPago).InnerText)
            Campo = EPorcDr1
            oGen_Documento.PorcDr1 = IIf(XNode.SelectSingleNode(EPorcDr1).InnerText = "", 0, XNode.SelectSingleNode(EPorcDr1).InnerText)
            Campo = EPorcDr2
            oGen_Documento.PorcDr2 = IIf(XNode.SelectSingleNode(EPorcDr2).InnerText = "", 0, XNode.SelectSingleNode(EPorcDr2).InnerText)
            Campo = EPorcDr3
            oGen_Documento.PorcDr3 = IIf(XNode.SelectSingleNode(EPorcDr3).InnerText = "", 0, XNode.SelectSingleNode(EPorcDr3).InnerText)
            Campo = EPorcDr4
            oGen_Documento.PorcDr4 = IIf(XNode.SelectSingleNode(EPorcDr4).InnerText = "", 0, XNode.SelectSingleNode(EPorcDr4).InnerText)
            Campo = EMultipagina
            oGen_Documento.Multipagina = XNode.SelectSingleNode(EMultipagina).InnerText
            Campo = ENetoBimoneda
            ' The four Bimoneda amounts and parities, and ParidadAdic after them, also turn an
            ' empty text into 0; a value that is present goes to the member as read.
            oGen_Documento.NetoBimoneda = IIf(XNode.SelectSingleNode(ENetoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(ENetoBimoneda).InnerText)
            Campo = ESubtotalBimoneda
            oGen_Documento.SubtotalBimoneda = IIf(XNode.SelectSingleNode(ESubtotalBimoneda).InnerText = "", 0, XNode.SelectSingleNode(ESubtotalBimoneda).InnerText)
            Campo = ETotalBimoneda
            oGen_Documento.TotalBimoneda = IIf(XNode.SelectSingleNode(ETotalBimoneda).InnerText = "", 0, XNode.SelectSingleNode(ETotalBimoneda).InnerText)
            Campo = EParidadBimoneda
            oGen_Documento.ParidadBimoneda = IIf(XNode.SelectSingleNode(EParidadBimoneda).InnerText = "", 0, XNode.SelectSingleNode(EParidadBimoneda).InnerText)
            Campo = EParidadAdic
            oGen_Documento.ParidadAdic = IIf(XNode.SelectSingleNode(EParidadAdic).InnerText = "", 0, XNode.SelectSingleNode(EParidadAdic).InnerText)
            Campo = EAnalisisE1
            ' The analysis fields have no named property here. Each is written through the
            ' TextValue indexer, keyed by a GenDocumento.Cols member whose number matches the
            ' number in the path constant, from 1 to 60. The text is stored unchanged, with no
            ' default for an empty element.
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE1) = XNode.SelectSingleNode(EAnalisisE1).InnerText
            Campo = EAnalisisE2
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE2) = XNode.SelectSingleNode(EAnalisisE2).InnerText
            Campo = EAnalisisE3
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE3) = XNode.SelectSingleNode(EAnalisisE3).InnerText
            Campo = EAnalisisE4
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE4) = XNode.SelectSingleNode(EAnalisisE4).InnerText
            Campo = EUsuarioAprueba
            oGen_Documento.UsuarioAprueba = XNode.SelectSingleNode(EUsuarioAprueba).InnerText
            Campo = EANALISISE5
            ' The constants from E5 to E20 are spelled in capitals but still pair with the Cols
            ' member of the same number. The analysis run is broken by UsuarioAprueba above and by
            ' five other fields after E20 and E30, so the reads do not follow the analysis
            ' numbering as one block.
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE5) = XNode.SelectSingleNode(EANALISISE5).InnerText
            Campo = EANALISISE6
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE6) = XNode.SelectSingleNode(EANALISISE6).InnerText
            Campo = EANALISISE7
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE7) = XNode.SelectSingleNode(EANALISISE7).InnerText
            Campo = EANALISISE8
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE8) = XNode.SelectSingleNode(EANALISISE8).InnerText
            Campo = EANALISISE9
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE9) = XNode.SelectSingleNode(EANALISISE9).InnerText
            Campo = EANALISISE10
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE10) = XNode.SelectSingleNode(EANALISISE10).InnerText
            Campo = EANALISISE11
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE11) = XNode.SelectSingleNode(EANALISISE11).InnerText
            Campo = EANALISISE12
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE12) = XNode.SelectSingleNode(EANALISISE12).InnerText
            Campo = EANALISISE13
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE13) = XNode.SelectSingleNode(EANALISISE13).InnerText
            Campo = EANALISISE14
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE14) = XNode.SelectSingleNode(EANALISISE14).InnerText
            Campo = EANALISISE15
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE15) = XNode.SelectSingleNode(EANALISISE15).InnerText
            Campo = EANALISISE16
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE16) = XNode.SelectSingleNode(EANALISISE16).InnerText
            Campo = EANALISISE17
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE17) = XNode.SelectSingleNode(EANALISISE17).InnerText
            Campo = EANALISISE18
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE18) = XNode.SelectSingleNode(EANALISISE18).InnerText
            Campo = EANALISISE19
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE19) = XNode.SelectSingleNode(EANALISISE19).InnerText
            Campo = EANALISISE20
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE20) = XNode.SelectSingleNode(EANALISISE20).InnerText
            Campo = EIdFolioSucursal
            ' IdFolioSucursal, SUPER_DR and usuariocierre are plain text copies with no empty
            ' default, read between the twentieth and twenty-first analysis entries.
            oGen_Documento.IdFolioSucursal = XNode.SelectSingleNode(EIdFolioSucursal).InnerText
            Campo = ESUPER_DR
            oGen_Documento.SUPER_DR = XNode.SelectSingleNode(ESUPER_DR).InnerText
            Campo = Eusuariocierre
            oGen_Documento.usuariocierre = XNode.SelectSingleNode(Eusuariocierre).InnerText
            Campo = EFechaCierre
            oGen_Documento.FechaCierre = IIf(XNode.SelectSingleNode(EFechaCierre).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaCierre).InnerText)
            Campo = EAnalisisE21
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE21) = XNode.SelectSingleNode(EAnalisisE21).InnerText
            Campo = EAnalisisE22
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE22) = XNode.SelectSingleNode(EAnalisisE22).InnerText
            Campo = EAnalisisE23
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE23) = XNode.SelectSingleNode(EAnalisisE23).InnerText
            Campo = EAnalisisE24
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE24) = XNode.SelectSingleNode(EAnalisisE24).InnerText
            Campo = EAnalisisE25
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE25) = XNode.SelectSingleNode(EAnalisisE25).InnerText
            Campo = EAnalisisE26
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE26) = XNode.SelectSingleNode(EAnalisisE26).InnerText
            Campo = EAnalisisE27
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE27) = XNode.SelectSingleNode(EAnalisisE27).InnerText
            Campo = EAnalisisE28
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE28) = XNode.SelectSingleNode(EAnalisisE28).InnerText
            Campo = EAnalisisE29
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE29) = XNode.SelectSingleNode(EAnalisisE29).InnerText
            Campo = EAnalisisE30
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE30) = XNode.SelectSingleNode(EAnalisisE30).InnerText
            Campo = EFechaAprueba
            oGen_Documento.FechaAprueba = IIf(XNode.SelectSingleNode(EFechaAprueba).InnerText = "", "01/01/1900", XNode.SelectSingleNode(EFechaAprueba).InnerText)
            Campo = EAnalisisE31
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE31) = XNode.SelectSingleNode(EAnalisisE31).InnerText
            Campo = EAnalisisE32
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE32) = XNode.SelectSingleNode(EAnalisisE32).InnerText
            Campo = EAnalisisE33
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE33) = XNode.SelectSingleNode(EAnalisisE33).InnerText
            Campo = EAnalisisE34
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE34) = XNode.SelectSingleNode(EAnalisisE34).InnerText
            Campo = EAnalisisE35
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE35) = XNode.SelectSingleNode(EAnalisisE35).InnerText
            Campo = EAnalisisE36
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE36) = XNode.SelectSingleNode(EAnalisisE36).InnerText
            Campo = EAnalisisE37
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE37) = XNode.SelectSingleNode(EAnalisisE37).InnerText
            Campo = EAnalisisE38
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE38) = XNode.SelectSingleNode(EAnalisisE38).InnerText
            Campo = EAnalisisE39
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE39) = XNode.SelectSingleNode(EAnalisisE39).InnerText
            Campo = EAnalisisE40
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE40) = XNode.SelectSingleNode(EAnalisisE40).InnerText
            Campo = EAnalisisE41
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE41) = XNode.SelectSingleNode(EAnalisisE41).InnerText
            Campo = EAnalisisE42
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE42) = XNode.SelectSingleNode(EAnalisisE42).InnerText
            Campo = EAnalisisE43
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE43) = XNode.SelectSingleNode(EAnalisisE43).InnerText
            Campo = EAnalisisE44
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE44) = XNode.SelectSingleNode(EAnalisisE44).InnerText
            Campo = EAnalisisE45
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE45) = XNode.SelectSingleNode(EAnalisisE45).InnerText
            Campo = EAnalisisE46
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE46) = XNode.SelectSingleNode(EAnalisisE46).InnerText
            Campo = EAnalisisE47
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE47) = XNode.SelectSingleNode(EAnalisisE47).InnerText
            Campo = EAnalisisE48
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE48) = XNode.SelectSingleNode(EAnalisisE48).InnerText
            Campo = EAnalisisE49
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE49) = XNode.SelectSingleNode(EAnalisisE49).InnerText
            Campo = EAnalisisE50
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE50) = XNode.SelectSingleNode(EAnalisisE50).InnerText
            Campo = EAnalisisE51
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE51) = XNode.SelectSingleNode(EAnalisisE51).InnerText
            Campo = EAnalisisE52
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE52) = XNode.SelectSingleNode(EAnalisisE52).InnerText
            Campo = EAnalisisE53
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE53) = XNode.SelectSingleNode(EAnalisisE53).InnerText
            Campo = EAnalisisE54
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE54) = XNode.SelectSingleNode(EAnalisisE54).InnerText
            Campo = EAnalisisE55
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE55) = XNode.SelectSingleNode(EAnalisisE55).InnerText
            Campo = EAnalisisE56
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE56) = XNode.SelectSingleNode(EAnalisisE56).InnerText
            Campo = EAnalisisE57
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE57) = XNode.SelectSingleNode(EAnalisisE57).InnerText
            Campo = EAnalisisE58
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE58) = XNode.SelectSingleNode(EAnalisisE58).InnerText
            Campo = EAnalisisE59
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE59) = XNode.SelectSingleNode(EAnalisisE59).InnerText
            Campo = EAnalisisE60
            ' This is the last element read; reaching the Return below means every element from
            ' CtaCte through AnalisisE60 was present and every assignment succeeded.
            oGen_Documento.TextValue(GenDocumento.Cols.AnalisisE60) = XNode.SelectSingleNode(EAnalisisE60).InnerText

            ' Success returns 1, the same value the Catch returns, so the result alone does not
            ' tell a caller whether the header was read in full.
            Return 1

        Catch ex As Exception
            ' Any exception raised inside the Try ends up here, whether from a missing element or
            ' from an assignment the member rejects. Members set before the failure remain set on
            ' oGen_Documento, and the elements after it are not read.
            Dim oAdv As Advertencias
            oAdv = New Advertencias
            ' Builds the warning from the element that failed (Campo), the literal section name
            ' "Encabezado" and the document's Correlativo text, and concatenates it onto the
            ' current MensajeProceso value instead of replacing it. This lookup of Correlativo
            ' cannot fail for a missing element, since the same lookup already succeeded outside
            ' the Try.
            MensajeProceso = MensajeProceso + oAdv.ErroresXML(Campo, "Encabezado", XNode.SelectSingleNode(ECorrelativo).InnerText)
            ' The failure is still reported as 1; the caller sees it only in the text added to
            ' MensajeProceso and in the partly filled oGen_Documento.
            Return 1
        End Try
    End Function

End Class
