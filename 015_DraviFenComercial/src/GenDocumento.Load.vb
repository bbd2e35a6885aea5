' Fills a GenDocumento from the current row of a SqlDataReader, one g-prefixed field per column,
' then copies most of those values into matching gSave_ fields. Columns are read by name in a
' single pass. Some go through Sql2Vb with a TipoDato argument, and the rest are assigned straight
' from the reader's indexer. The copy step runs only after every read, so each gSave_ field ends
' up equal to its g field as it stood when loading finished. gTipoDocto, gCorrelativo, gCtaCte and
' gNumero are read but get no gSave_ partner.
Imports DraviFen.AccesoDatos.FuncionesSQL
Imports DraviFen.Comun

Partial Public Class GenDocumento

#Region " Métodos "

    ''' <summary>
    ''' Private, so only code inside GenDocumento, in any of its partial files, can call it. The
    ''' caller must pass a reader already moved onto a row by Read, because SqlDataReader throws
    ''' InvalidOperationException otherwise. The reader is neither advanced nor closed here, so the
    ''' caller keeps ownership of it and chooses which row is loaded. Every column named below must
    ''' be in the result set. The string indexer throws IndexOutOfRangeException for an unknown
    ''' name, which stops Load part-way with only the earlier fields set.
    ''' </summary>
    Private Function Load(ByVal oDataReader As SqlClient.SqlDataReader) As String

        ' These four reads come first and, unlike nearly every field after them, have no gSave_
        ' counterpart assigned in the copy block at the end of the method.
        gTipoDocto = Sql2Vb(oDataReader("tipodocto"), TipoDato.deString)
        gCorrelativo = Sql2Vb(oDataReader("correlativo"), TipoDato.deString)
        gCtaCte = Sql2Vb(oDataReader("ctacte"), TipoDato.deString)
        gNumero = Sql2Vb(oDataReader("numero"), TipoDato.deString)
        ' The only column converted with TipoDato.deFecha. Every other Sql2Vb call in this method
        ' passes TipoDato.deString, whatever the column holds.
        gFecha = Sql2Vb(oDataReader("fecha"), TipoDato.deFecha)
        gProveedor = Sql2Vb(oDataReader("proveedor"), TipoDato.deString)
        ' From here down to gUsuarioModif, the value goes in without Sql2Vb. The Object returned
        ' by the indexer reaches each field only through Visual Basic's implicit conversion to
        ' that field's declared type, and a database NULL arrives as DBNull.Value instead of
        ' passing through the helper.
        gCliente = oDataReader("cliente")
        gBodega = oDataReader("bodega")
        gBodega2 = oDataReader("bodega2")
        gLocal = oDataReader("local")
        gComprador = oDataReader("comprador")
        ' Column names mix letter case, as with cliente and Vendedor. SqlDataReader retries a
        ' failed exact-case lookup case-insensitively, so either spelling resolves as long as the
        ' name is otherwise identical.
        gVendedor = oDataReader("Vendedor")
        gCentroCosto = oDataReader("CentroCosto")
        gFechaVcto = oDataReader("FechaVcto")
        gListaPrecio = oDataReader("ListaPrecio")
        gAnalisis = oDataReader("Analisis")
        gZona = oDataReader("Zona")
        gTipoCta = oDataReader("TipoCta")
        gMoneda = oDataReader("Moneda")
        gParidad = oDataReader("Paridad")
        gRefTipoDocto = oDataReader("RefTipoDocto")
        gRefCorrelativo = oDataReader("RefCorrelativo")
        gReferenciaExterna = oDataReader("ReferenciaExterna")
        ' The amounts are taken exactly as stored. Nothing here recomputes them or checks Neto,
        ' SubTotal and Total against each other, so the fields hold whatever the row holds.
        gNeto = oDataReader("Neto")
        gSubTotal = oDataReader("SubTotal")
        gTotal = oDataReader("Total")
        ' The Ingreso amounts are read independently of Neto, SubTotal and Total above, with no
        ' link between the two sets in this method.
        gNetoIngreso = oDataReader("NetoIngreso")
        gSubTotalIngreso = oDataReader("SubTotalIngreso")
        gTotalIngreso = oDataReader("TotalIngreso")
        gCentraliza = oDataReader("Centraliza")
        gValoriza = oDataReader("Valoriza")
        gCosteo = oDataReader("Costeo")
        gAprobacion = oDataReader("Aprobacion")
        gTipoComprobante = oDataReader("TipoComprobante")
        gNroComprobante = oDataReader("NroComprobante")
        gFechaComprobante = oDataReader("FechaComprobante")
        gPeriodoLibro = oDataReader("PeriodoLibro")
        gFactorMonto = oDataReader("FactorMonto")
        gFactorMontoProyectado = oDataReader("FactorMontoProyectado")
        gTipoCtaCte = oDataReader("TipoCtaCte")
        gIdCtaCte = oDataReader("IdCtaCte")
        gGlosa = oDataReader("Glosa")
        gComentario1 = oDataReader("Comentario1")
        gComentario2 = oDataReader("Comentario2")
        gComentario3 = oDataReader("Comentario3")
        gComentario4 = oDataReader("Comentario4")
        ' Estado and FechaEstado are read as two separate columns. Neither value is checked
        ' against the other here.
        gEstado = oDataReader("Estado")
        gFechaEstado = oDataReader("FechaEstado")
        gNroMensaje = oDataReader("NroMensaje")
        gVigencia = oDataReader("Vigencia")
        gEmitido = oDataReader("Emitido")
        gPorcentajeAsignado = oDataReader("PorcentajeAsignado")
        gAdjuntos = oDataReader("Adjuntos")
        gDireccion = oDataReader("Direccion")
        gCiudad = oDataReader("Ciudad")
        gComuna = oDataReader("Comuna")
        gEstadoDir = oDataReader("EstadoDir")
        gPais = oDataReader("Pais")
        gContacto = oDataReader("Contacto")
        ' FechaModif, FechaUModif and UsuarioModif are loaded like any other column. Load does not
        ' set or update them itself.
        gFechaModif = oDataReader("FechaModif")
        gFechaUModif = oDataReader("FechaUModif")
        gUsuarioModif = oDataReader("UsuarioModif")
        ' From ComisionCantidad to the end of the reads, every column goes back through Sql2Vb,
        ' always with TipoDato.deString. That includes columns whose names read as amounts,
        ' percentages or rates, because the same argument is passed regardless of the column.
        gComisionCantidad = Sql2Vb(oDataReader("ComisionCantidad"), TipoDato.deString)
        gComisionLPrecio = Sql2Vb(oDataReader("ComisionLPrecio"), TipoDato.deString)
        gComisionMonto = Sql2Vb(oDataReader("ComisionMonto"), TipoDato.deString)
        gHora = Sql2Vb(oDataReader("Hora"), TipoDato.deString)
        gCaja = Sql2Vb(oDataReader("Caja"), TipoDato.deString)
        gPago = Sql2Vb(oDataReader("Pago"), TipoDato.deString)
        gDonacion = Sql2Vb(oDataReader("Donacion"), TipoDato.deString)
        gIdApertura = Sql2Vb(oDataReader("IdApertura"), TipoDato.deString)
        gDrCondPago = Sql2Vb(oDataReader("DrCondPago"), TipoDato.deString)
        ' The four PorcDr columns are read one by one into separate fields. No total or range is
        ' checked across them.
        gPorcDr1 = Sql2Vb(oDataReader("PorcDr1"), TipoDato.deString)
        gPorcDr2 = Sql2Vb(oDataReader("PorcDr2"), TipoDato.deString)
        gPorcDr3 = Sql2Vb(oDataReader("PorcDr3"), TipoDato.deString)
        gPorcDr4 = Sql2Vb(oDataReader("PorcDr4"), TipoDato.deString)
        gMultipagina = Sql2Vb(oDataReader("Multipagina"), TipoDato.deString)
        gParidadAdic = Sql2Vb(oDataReader("ParidadAdic"), TipoDato.deString)
        ' NetoBimoneda, SubtotalBimoneda and TotalBimoneda, along with ParidadBimoneda below, are
        ' loaded separately from the Neto, SubTotal and Total read directly above. This method
        ' does not convert one set from the other.
        gNetoBimoneda = Sql2Vb(oDataReader("NetoBimoneda"), TipoDato.deString)
        gSubtotalBimoneda = Sql2Vb(oDataReader("SubtotalBimoneda"), TipoDato.deString)
        gTotalBimoneda = Sql2Vb(oDataReader("TotalBimoneda"), TipoDato.deString)
        gParidadBimoneda = Sql2Vb(oDataReader("ParidadBimoneda"), TipoDato.deString)
        ' The AnalisisE columns, numbered 1 to 60, are read one line each. UsuarioAprueba sits
        ' between E4 and E5, and the gSave_ block repeats that same order.
        gAnalisisE1 = Sql2Vb(oDataReader("AnalisisE1"), TipoDato.deString)
        gAnalisisE2 = Sql2Vb(oDataReader("AnalisisE2"), TipoDato.deString)
        gAnalisisE3 = Sql2Vb(oDataReader("AnalisisE3"), TipoDato.deString)
        gAnalisisE4 = Sql2Vb(oDataReader("AnalisisE4"), TipoDato.deString)
        gUsuarioAprueba = Sql2Vb(oDataReader("UsuarioAprueba"), TipoDato.deString)
        gAnalisisE5 = Sql2Vb(oDataReader("AnalisisE5"), TipoDato.deString)
        gAnalisisE6 = Sql2Vb(oDataReader("AnalisisE6"), TipoDato.deString)
        gAnalisisE7 = Sql2Vb(oDataReader("AnalisisE7"), TipoDato.deString)
        gAnalisisE8 = Sql2Vb(oDataReader("AnalisisE8"), TipoDato.deString)
        gAnalisisE9 = Sql2Vb(oDataReader("AnalisisE9"), TipoDato.deString)
        gAnalisisE10 = Sql2Vb(oDataReader("AnalisisE10"), TipoDato.deString)
        gAnalisisE11 = Sql2Vb(oDataReader("AnalisisE11"), TipoDato.deString)
        gAnalisisE12 = Sql2Vb(oDataReader("AnalisisE12"), TipoDato.deString)
        gAnalisisE13 = Sql2Vb(oDataReader("AnalisisE13"), TipoDato.deString)
        gAnalisisE14 = Sql2Vb(oDataReader("AnalisisE14"), TipoDato.deString)
        gAnalisisE15 = Sql2Vb(oDataReader("AnalisisE15"), TipoDato.deString)
        gAnalisisE16 = Sql2Vb(oDataReader("AnalisisE16"), TipoDato.deString)
        gAnalisisE17 = Sql2Vb(oDataReader("AnalisisE17"), TipoDato.deString)
        gAnalisisE18 = Sql2Vb(oDataReader("AnalisisE18"), TipoDato.deString)
        gAnalisisE19 = Sql2Vb(oDataReader("AnalisisE19"), TipoDato.deString)
        gAnalisisE20 = Sql2Vb(oDataReader("AnalisisE20"), TipoDato.deString)
        gAnalisisE21 = Sql2Vb(oDataReader("AnalisisE21"), TipoDato.deString)
        gAnalisisE22 = Sql2Vb(oDataReader("AnalisisE22"), TipoDato.deString)
        gAnalisisE23 = Sql2Vb(oDataReader("AnalisisE23"), TipoDato.deString)
        gAnalisisE24 = Sql2Vb(oDataReader("AnalisisE24"), TipoDato.deString)
        gAnalisisE25 = Sql2Vb(oDataReader("AnalisisE25"), TipoDato.deString)
        gAnalisisE26 = Sql2Vb(oDataReader("AnalisisE26"), TipoDato.deString)
        gAnalisisE27 = Sql2Vb(oDataReader("AnalisisE27"), TipoDato.deString)
        gAnalisisE28 = Sql2Vb(oDataReader("AnalisisE28"), TipoDato.deString)
        gAnalisisE29 = Sql2Vb(oDataReader("AnalisisE29"), TipoDato.deString)
        gAnalisisE30 = Sql2Vb(oDataReader("AnalisisE30"), TipoDato.deString)
        gAnalisisE31 = Sql2Vb(oDataReader("AnalisisE31"), TipoDato.deString)
        gAnalisisE32 = Sql2Vb(oDataReader("AnalisisE32"), TipoDato.deString)
        gAnalisisE33 = Sql2Vb(oDataReader("AnalisisE33"), TipoDato.deString)
        gAnalisisE34 = Sql2Vb(oDataReader("AnalisisE34"), TipoDato.deString)
        gAnalisisE35 = Sql2Vb(oDataReader("AnalisisE35"), TipoDato.deString)
        gAnalisisE36 = Sql2Vb(oDataReader("AnalisisE36"), TipoDato.deString)
        gAnalisisE37 = Sql2Vb(oDataReader("AnalisisE37"), TipoDato.deString)
        gAnalisisE38 = Sql2Vb(oDataReader("AnalisisE38"), TipoDato.deString)
        gAnalisisE39 = Sql2Vb(oDataReader("AnalisisE39"), TipoDato.deString)
        gAnalisisE40 = Sql2Vb(oDataReader("AnalisisE40"), TipoDato.deString)
        gAnalisisE41 = Sql2Vb(oDataReader("AnalisisE41"), TipoDato.deString)
        gAnalisisE42 = Sql2Vb(oDataReader("AnalisisE42"), TipoDato.deString)
        gAnalisisE43 = Sql2Vb(oDataReader("AnalisisE43"), TipoDato.deString)
        gAnalisisE44 = Sql2Vb(oDataReader("AnalisisE44"), TipoDato.deString)
        gAnalisisE45 = Sql2Vb(oDataReader("AnalisisE45"), TipoDato.deString)
        gAnalisisE46 = Sql2Vb(oDataReader("AnalisisE46"), TipoDato.deString)
        gAnalisisE47 = Sql2Vb(oDataReader("AnalisisE47"), TipoDato.deString)
        gAnalisisE48 = Sql2Vb(oDataReader("AnalisisE48"), TipoDato.deString)
        gAnalisisE49 = Sql2Vb(oDataReader("AnalisisE49"), TipoDato.deString)
        gAnalisisE50 = Sql2Vb(oDataReader("AnalisisE50"), TipoDato.deString)
        gAnalisisE51 = Sql2Vb(oDataReader("AnalisisE51"), TipoDato.deString)
        gAnalisisE52 = Sql2Vb(oDataReader("AnalisisE52"), TipoDato.deString)
        gAnalisisE53 = Sql2Vb(oDataReader("AnalisisE53"), TipoDato.deString)
        gAnalisisE54 = Sql2Vb(oDataReader("AnalisisE54"), TipoDato.deString)
        gAnalisisE55 = Sql2Vb(oDataReader("AnalisisE55"), TipoDato.deString)
        gAnalisisE56 = Sql2Vb(oDataReader("AnalisisE56"), TipoDato.deString)
        gAnalisisE57 = Sql2Vb(oDataReader("AnalisisE57"), TipoDato.deString)
        gAnalisisE58 = Sql2Vb(oDataReader("AnalisisE58"), TipoDato.deString)
        gAnalisisE59 = Sql2Vb(oDataReader("AnalisisE59"), TipoDato.deString)
        gAnalisisE60 = Sql2Vb(oDataReader("AnalisisE60"), TipoDato.deString)
        ' The last column read. Any column added to the query and wanted on the object needs its
        ' own line in this list, because nothing iterates over the reader's columns.
        gIdFolioSucursal = Sql2Vb(oDataReader("IdFolioSucursal"), TipoDato.deString)

        ' Save...
        gSave_Fecha = gFecha
        ' Runs only after every read above, so each gSave_ field takes the value its g field holds
        ' once loading is complete. Moving one of these lines above the matching read would copy
        ' the field's earlier value instead.
        gSave_Proveedor = gProveedor
        gSave_Cliente = gCliente
        gSave_Bodega = gBodega
        gSave_Bodega2 = gBodega2
        gSave_Local = gLocal
        gSave_Comprador = gComprador
        gSave_Vendedor = gVendedor
        gSave_CentroCosto = gCentroCosto
        gSave_FechaVcto = gFechaVcto
        gSave_ListaPrecio = gListaPrecio
        gSave_Analisis = gAnalisis
        gSave_Zona = gZona
        gSave_TipoCta = gTipoCta
        gSave_Moneda = gMoneda
        gSave_Paridad = gParidad
        gSave_RefTipoDocto = gRefTipoDocto
        gSave_RefCorrelativo = gRefCorrelativo
        gSave_ReferenciaExterna = gReferenciaExterna
        ' Reassigning gNeto, gSubTotal or gTotal after Load leaves these saved copies at the
        ' loaded values until something assigns them again.
        gSave_Neto = gNeto
        gSave_SubTotal = gSubTotal
        gSave_Total = gTotal
        gSave_NetoIngreso = gNetoIngreso
        gSave_SubTotalIngreso = gSubTotalIngreso
        gSave_TotalIngreso = gTotalIngreso
        ' Centraliza, Valoriza, Costeo and Aprobacion are copied with no conversion. Each saved
        ' field receives exactly what the g field received from the reader.
        gSave_Centraliza = gCentraliza
        gSave_Valoriza = gValoriza
        gSave_Costeo = gCosteo
        gSave_Aprobacion = gAprobacion
        gSave_TipoComprobante = gTipoComprobante
        gSave_NroComprobante = gNroComprobante
        gSave_FechaComprobante = gFechaComprobante
        gSave_PeriodoLibro = gPeriodoLibro
        gSave_FactorMonto = gFactorMonto
        gSave_FactorMontoProyectado = gFactorMontoProyectado
        gSave_TipoCtaCte = gTipoCtaCte
        gSave_IdCtaCte = gIdCtaCte
        gSave_Glosa = gGlosa
        gSave_Comentario1 = gComentario1
        gSave_Comentario2 = gComentario2
        gSave_Comentario3 = gComentario3
        gSave_Comentario4 = gComentario4
        ' gSave_Estado and gSave_FechaEstado are copied as a pair, so after Load both match the
        ' values read from the same row.
        gSave_Estado = gEstado
        gSave_FechaEstado = gFechaEstado
        gSave_NroMensaje = gNroMensaje
        gSave_Vigencia = gVigencia
        gSave_Emitido = gEmitido
        gSave_PorcentajeAsignado = gPorcentajeAsignado
        gSave_Adjuntos = gAdjuntos
        gSave_Direccion = gDireccion
        gSave_Ciudad = gCiudad
        gSave_Comuna = gComuna
        gSave_EstadoDir = gEstadoDir
        gSave_Pais = gPais
        gSave_Contacto = gContacto
        gSave_FechaModif = gFechaModif
        gSave_FechaUModif = gFechaUModif
        gSave_UsuarioModif = gUsuarioModif
        ' From here on, the copies take the values already passed through Sql2Vb, not the raw
        ' reader objects, because the g fields were assigned that way above.
        gSave_ComisionCantidad = gComisionCantidad
        gSave_ComisionLPrecio = gComisionLPrecio
        gSave_ComisionMonto = gComisionMonto
        gSave_Hora = gHora
        gSave_Caja = gCaja
        gSave_Pago = gPago
        gSave_Donacion = gDonacion
        gSave_IdApertura = gIdApertura
        gSave_DrCondPago = gDrCondPago
        gSave_PorcDr1 = gPorcDr1
        gSave_PorcDr2 = gPorcDr2
        gSave_PorcDr3 = gPorcDr3
        gSave_PorcDr4 = gPorcDr4
        gSave_Multipagina = gMultipagina
        gSave_ParidadAdic = gParidadAdic
        gSave_NetoBimoneda = gNetoBimoneda
        gSave_SubtotalBimoneda = gSubtotalBimoneda
        gSave_TotalBimoneda = gTotalBimoneda
        gSave_ParidadBimoneda = gParidadBimoneda
        ' The AnalisisE copies follow the same numbering as the reads. A field missed here would
        ' keep no loaded copy, even though its g field was filled.
        gSave_AnalisisE1 = gAnalisisE1
        gSave_AnalisisE2 = gAnalisisE2
        gSave_AnalisisE3 = gAnalisisE3
        gSave_AnalisisE4 = gAnalisisE4
        ' Copied at the same position as its read, between E4 and E5, so the two blocks line up
        ' line by line.
        gSave_UsuarioAprueba = gUsuarioAprueba
        gSave_AnalisisE5 = gAnalisisE5
        gSave_AnalisisE6 = gAnalisisE6
        gSave_AnalisisE7 = gAnalisisE7
        gSave_AnalisisE8 = gAnalisisE8
        gSave_AnalisisE9 = gAnalisisE9
        gSave_AnalisisE10 = gAnalisisE10
        gSave_AnalisisE11 = gAnalisisE11
        gSave_AnalisisE12 = gAnalisisE12
        gSave_AnalisisE13 = gAnalisisE13
        gSave_AnalisisE14 = gAnalisisE14
        gSave_AnalisisE15 = gAnalisisE15
        gSave_AnalisisE16 = gAnalisisE16
        gSave_AnalisisE17 = gAnalisisE17
        gSave_AnalisisE18 = gAnalisisE18
        gSave_AnalisisE19 = gAnalisisE19
        gSave_AnalisisE20 = gAnalisisE20
        gSave_AnalisisE21 = gAnalisisE21
        gSave_AnalisisE22 = gAnalisisE22
        gSave_AnalisisE23 = gAnalisisE23
        gSave_AnalisisE24 = gAnalisisE24
        gSave_AnalisisE25 = gAnalisisE25
        gSave_AnalisisE26 = gAnalisisE26
        gSave_AnalisisE27 = gAnalisisE27
        gSave_AnalisisE28 = gAnalisisE28
        gSave_AnalisisE29 = gAnalisisE29
        gSave_AnalisisE30 = gAnalisisE30
        gSave_AnalisisE31 = gAnalisisE31
        gSave_AnalisisE32 = gAnalisisE32
        gSave_AnalisisE33 = gAnalisisE33
        gSave_AnalisisE34 = gAnalisisE34
        gSave_AnalisisE35 = gAnalisisE35
        gSave_AnalisisE36 = gAnalisisE36
        gSave_AnalisisE37 = gAnalisisE37
        gSave_AnalisisE38 = gAnalisisE38
        gSave_AnalisisE39 = gAnalisisE39
        gSave_AnalisisE40 = gAnalisisE40
        gSave_AnalisisE41 = gAnalisisE41
        gSave_AnalisisE42 = gAnalisisE42
        gSave_AnalisisE43 = gAnalisisE43
        gSave_AnalisisE44 = gAnalisisE44
        gSave_AnalisisE45 = gAnalisisE45
        gSave_AnalisisE46 = gAnalisisE46
        gSave_AnalisisE47 = gAnalisisE47
        gSave_AnalisisE48 = gAnalisisE48
        gSave_AnalisisE49 = gAnalisisE49
        gSave_AnalisisE50 = gAnalisisE50
        gSave_AnalisisE51 = gAnalisisE51
        gSave_AnalisisE52 = gAnalisisE52
        gSave_AnalisisE53 = gAnalisisE53
        gSave_AnalisisE54 = gAnalisisE54
        gSave_AnalisisE55 = gAnalisisE55
        gSave_AnalisisE56 = gAnalisisE56
        gSave_AnalisisE57 = gAnalisisE57
        gSave_AnalisisE58 = gAnalisisE58
        gSave_AnalisisE59 = gAnalisisE59
        gSave_AnalisisE60 = gAnalisisE60
        ' The saved copies cover only what this block lists. A g field read above with no line
        ' here, such as gNumero, gets no saved copy from Load.
        gSave_IdFolioSucursal = gIdFolioSucursal

    End Function

#End Region

End Class
