''' <summary>
''' Groups four enumerations that give explicit integer numbers to named fields, plus two stateless
''' helper functions. posicion turns a zero-based index into spreadsheet-style column letters (A to
''' Z, then AA to ZZ). ErroresXML formats a one-line data-type error message naming a node, a record
''' type and a correlative. The class declares no fields, so the functions share no state and can be
''' called in any order on any instance.
''' </summary>
Public Class Advertencias

    ''' <summary>
    ''' Values run from 1 through 118 with no gaps or repeats. Each value is written explicitly, so
    ''' a new member must take the next unused number (119) to keep every value distinct.
    ''' </summary>
    Public Enum EncE
        Empresa = 1
        TipoDocto = 2
        Correlativo = 3
        CtaCte = 4
        Numero = 5
        Fecha = 6
        Proveedor = 7
        Cliente = 8
        Bodega = 9
        Bodega2 = 10
        Local = 11
        Comprador = 12
        Vendedor = 13
        CentroCosto = 14
        FechaVcto = 15
        ListaPrecio = 16
        Analisis = 17
        zona = 18
        TipoCta = 19
        Moneda = 20
        Paridad = 21
        RefTipodocto = 22
        RefCorrelativo = 23
        ReferenciaExterna = 24
        Neto = 25
        Subtotal = 26
        Total = 27
        NetoIngreso = 28
        SubTotalIngreso = 29
        TotalIngreso = 30
        Centraliza = 31
        Valoriza = 32
        costeo = 33
        Aprobacion = 34
        TipoComprobante = 35
        NroComprobante = 36
        FechaComprobante = 37
        PeriodoLibro = 38
        FactorMonto = 39
        FactorMontoProyectado = 40
        TipoCtaCte = 41
        IdCtaCte = 42
        Glosa = 43
        Comentario1 = 44
        Comentario2 = 45
        Comentario3 = 46
        Comentario4 = 47
        Estado = 48
        FechaEstado = 49
        NroMensaje = 50
        Vigencia = 51
        Emitido = 52
        PorcentajeAsignado = 53
        Adjuntos = 54
        direccion = 55
        Ciudad = 56
        comuna = 57
        EstadoDir = 58
        Pais = 59
        Contacto = 60
        FechaModif = 61
        FechaUModif = 62
        UsuarioModif = 63
        ComisionCantidad = 64
        comisionLPrecio = 65
        ComisionMonto = 66
        Hora = 67
        Caja = 68
        Pago = 69
        Donacion = 70
        IdApertura = 71
        DrCondPago = 72
        PorcDr1 = 73
        PorcDr2 = 74
        PorcDr3 = 75
        PorcDr4 = 76
        Multipagina = 77
        NetoBimoneda = 78
        SubtotalBimoneda = 79
        TotalBimoneda = 80
        ParidadBimoneda = 81
        ParidadAdic = 82
        TextValue1 = 83
        TextValue2 = 84
        TextValue3 = 85
        TextValue4 = 86
        UsuarioAprueba = 87
        TextValue5 = 88
        TextValue6 = 89
        TextValue7 = 90
        TextValue8 = 91
        TextValue9 = 92
        TextValue10 = 93
        TextValue11 = 94
        TextValue12 = 95
        TextValue13 = 96
        TextValue14 = 97
        TextValue15 = 98
        TextValue16 = 99
        TextValue17 = 100
        TextValue18 = 101
        TextValue19 = 102
        TextValue20 = 103
        IdFolioSucursal = 104
        SUPER_DR = 105
        usuariocierre = 106
        FechaCierre = 107
        TextValue21 = 108
        TextValue22 = 109
        TextValue23 = 110
        TextValue24 = 111
        TextValue25 = 112
        TextValue26 = 113
        TextValue27 = 114
        TextValue28 = 115
        TextValue29 = 116
        TextValue30 = 117
        FechaAprueba = 118
    End Enum

    ''' <summary>
    ''' Numbered 1 through 27 consecutively. The first three members repeat EncE's names Empresa,
    ''' TipoDocto and Correlativo with the same values 1 to 3.
    ''' </summary>
    Public Enum EncP
        Empresa = 1
        TipoDocto = 2
        Correlativo = 3
        Linea = 4
        CodigoPago = 5
        TipoPago = 6
        FechaVcto = 7
        Monto = 8
        MontoIngreso = 9
        TipoDoctoPago = 10
        NroDoctoPago = 11
        Cuenta = 12
        MontoBimoneda = 13
        AjusteBimoneda = 14
        Entidad = 15
        NumAutoriza = 16
        CuentaPago = 17
        FechaVctoTarjeta = 18
        PropietarioTarjeta = 19
        FechaVctoDocto = 20
        RutComprador = 21
        RutGirador = 22
        MonedaPago = 23
        MontoPago = 24
        ParidadPago = 25
        ValorGenerico = 26
        LineaTipo = 27
    End Enum

    ''' <summary>
    ''' Numbered 1 through 14 with no gaps. As in EncP, the first three members share EncE's names
    ''' and values.
    ''' </summary>
    Public Enum EncV
        Empresa = 1
        TipoDocto = 2
        Correlativo = 3
        Nombre = 4
        Orden = 5
        Factor = 6
        Monto = 7
        MontoIngreso = 8
        Ajuste = 9
        AjusteIngreso = 10
        Texto = 11
        Porcentaje = 12
        MontoBimoneda = 13
        AjusteBimoneda = 14
    End Enum


    ''' <summary>
    ''' Numbering starts at 2 rather than 1. There is no Empresa member and no member with value 1,
    ''' so converting 1 to EncD gives an unnamed value. From 2 the values run without gaps up to
    ''' 184.
    ''' </summary>
    Public Enum EncD
        TipoDocto = 2
        Correlativo = 3
        Secuencia = 4
        Linea = 5
        Producto = 6
        Cantidad = 7
        Precio = 8
        PorcentajeDr = 9
        SubTotal = 10
        Impuesto = 11
        Neto = 12
        DRGlobal = 13
        Costo = 14
        Total = 15
        PrecioAjustado = 16
        UnidadIngreso = 17
        CantidadIngreso = 18
        PrecioIngreso = 19
        SubTotalIngreso = 20
        ImpuestoIngreso = 21
        NetoIngreso = 22
        DRGlobalIngreso = 23
        TotalIngreso = 24
        Serie = 25
        Lote = 26
        FechaVcto = 27
        TipoDoctoOrigen = 28
        CorrelativoOrigen = 29
        SecuenciaOrigen = 30
        Bodega = 31
        CentroCosto = 32
        Proceso = 33
        FactorInventario = 34
        FactorInvProyectado = 35
        FechaEntrega = 36
        CantidadAsignada = 37
        Fecha = 38
        Nivel = 39
        SecciaProceso = 40
        Comentario = 41
        Vigente = 42
        FechaModif = 43
        AUX_VALOR1 = 44
        AUX_VALOR2 = 45
        AUX_VALOR3 = 46
        AUX_VALOR4 = 47
        AUX_VALOR5 = 48
        AUX_VALOR6 = 49
        AUX_VALOR7 = 50
        AUX_VALOR8 = 51
        AUX_VALOR9 = 52
        AUX_VALOR10 = 53
        AUX_VALOR11 = 54
        AUX_VALOR12 = 55
        AUX_VALOR13 = 56
        AUX_VALOR14 = 57
        AUX_VALOR15 = 58
        AUX_VALOR16 = 59
        AUX_VALOR17 = 60
        AUX_VALOR18 = 61
        AUX_VALOR19 = 62
        AUX_VALOR20 = 63
        VALOR1 = 64
        VALOR2 = 65
        VALOR3 = 66
        VALOR4 = 67
        VALOR5 = 68
        VALOR6 = 69
        VALOR7 = 70
        VALOR8 = 71
        VALOR9 = 72
        VALOR10 = 73
        VALOR11 = 74
        VALOR12 = 75
        VALOR13 = 76
        VALOR14 = 77
        VALOR15 = 78
        VALOR16 = 79
        VALOR17 = 80
        VALOR18 = 81
        VALOR19 = 82
        VALOR20 = 83
        CUP = 84
        Ubicacion = 85
        Ubicacion2 = 86
        Cuenta = 87
        RFGrupo1 = 88
        RFGrupo2 = 89
        RFGrupo3 = 90
        Estado_Prod = 91
        Placa = 92
        Transportista = 93
        TipoPallet = 94
        TipoCaja = 95
        FactorImpto = 96
        SeriePrint = 97
        PrecioBimoneda = 98
        SubTotalBimoneda = 99
        ImpuestoBimoneda = 100
        NetoBimoneda = 101
        DrGlobalBimoneda = 102
        TotalBimoneda = 103
        PrecioListaP = 104
        Analisis1 = 105
        Analisis2 = 106
        Analisis3 = 107
        Analisis4 = 108
        Analisis5 = 109
        Analisis6 = 110
        Analisis7 = 111
        Analisis8 = 112
        Analisis9 = 113
        Analisis10 = 114
        Analisis11 = 115
        Analisis12 = 116
        Analisis13 = 117
        Analisis14 = 118
        Analisis15 = 119
        Analisis16 = 120
        Analisis17 = 121
        Analisis18 = 122
        Analisis19 = 123
        Analisis20 = 124
        UniMedDynamic = 125
        ProdAlias = 126
        FechaVigenciaLP = 127
        LoteDestino = 128
        SerieDestino = 129
        DoctoOrigenVal = 130
        DRGlobal1 = 131
        DRGlobal2 = 132
        DRGlobal3 = 133
        DRGlobal4 = 134
        DRGlobal5 = 135
        DRGlobal1Ingreso = 136
        DRGlobal2Ingreso = 137
        DRGlobal3Ingreso = 138
        DRGlobal4Ingreso = 139
        DRGlobal5Ingreso = 140
        DRGlobal1Bimoneda = 141
        DRGlobal2Bimoneda = 142
        DRGlobal3Bimoneda = 143
        DRGlobal4Bimoneda = 144
        DRGlobal5Bimoneda = 145
        PorcentajeDr2 = 146
        PorcentajeDr3 = 147
        PorcentajeDr4 = 148
        PorcentajeDr5 = 149
        ValPorcentajeDr1 = 150
        ValPorcentajeDr2 = 151
        ValPorcentajeDr3 = 152
        ValPorcentajeDr4 = 153
        ValPorcentajeDr5 = 154
        ValPorcentajeDr1Ingreso = 155
        ValPorcentajeDr2Ingreso = 156
        ValPorcentajeDr3Ingreso = 157
        ValPorcentajeDr4Ingreso = 158
        ValPorcentajeDr5Ingreso = 159
        ValPorcentajeDr1Bimoneda = 160
        ValPorcentajeDr2Bimoneda = 161
        ValPorcentajeDr3Bimoneda = 162
        ValPorcentajeDr4Bimoneda = 163
        ValPorcentajeDr5Bimoneda = 164
        CostoBimoneda = 165
        CupBimoneda = 166
        Analisis21 = 167
        Analisis22 = 168
        Analisis23 = 169
        Analisis24 = 170
        Analisis25 = 171
        Analisis26 = 172
        Analisis27 = 173
        Analisis28 = 174
        Analisis29 = 175
        Analisis30 = 176
        Receta = 177
        CuotaContrato = 178
        SecuenciaKit = 179
        MontoAsignadoIngreso = 180
        idDoctoDet = 181
        idDocto = 182
        OrigenIngreso = 183
        OrigenCodigo  = 184

    End Enum


    ''' <summary>
    ''' Expects a zero-based index from 0 to 701. For example, 0 gives "A", 25 gives "Z", 26 gives
    ''' "AA" and 701 gives "ZZ". Results never exceed two letters. A negative index, or one above
    ''' 701, falls outside the 26-entry arrays.
    ''' </summary>
    Public Function posicion(ByVal Numero As Integer) As String
        ' Both arrays hold the same letters A to Z. ALTERNATIVO1 supplies the single letter, or
        ' the first of two letters. ALTERNATIVO2 supplies the second letter.
        Dim ALTERNATIVO1() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "I", _
                       "J", "K", "L", "M", "N", "O", "P", "Q", _
                       "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
        Dim ALTERNATIVO2() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "I", _
                       "J", "K", "L", "M", "N", "O", "P", "Q", _
                       "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
        Dim PrimeraLetra As Integer
        Dim SegundaLetra As Integer

        ' Shifting to a one-based count lets the test below compare against 26 directly. The
        ' single-letter branch undoes the shift before indexing.
        Numero = Numero + 1

        ' Counts 1 to 26 map to one letter. Count 27, which is input 26, is the first that needs
        ' two letters.
        If Numero <= 26 Then
            Numero = Numero - 1
            Return ALTERNATIVO1(Numero)
        Else
            ' The slash is floating-point division, truncated by Fix, and the -1 makes the first
            ' letter zero-based. For input 52, Numero is 53, so Fix(52 / 26) - 1 = 1 picks "B".
            ' For input 51, Fix(50 / 26) - 1 = 0 picks "A".
            PrimeraLetra = CInt(Fix((Numero - 1) / 26)) - 1
            ' The remainder cycles 0 to 25 within each block of 26. For input 52 it is 52 Mod 26 =
            ' 0 ("A"), giving "BA". For input 51 it is 25 ("Z"), giving "AZ".
            SegundaLetra = ((Numero - 1) Mod 26)
            Return ALTERNATIVO1(PrimeraLetra) & ALTERNATIVO2(SegundaLetra)
        End If
    End Function


    ''' <summary>
    ''' Only concatenates its arguments and performs no checks on them. The node and correlative
    ''' appear between double quotes, while the record type appears without quotes. The message ends
    ''' with vbCrLf, so several results can be appended into one text with each message on its own
    ''' line.
    ''' </summary>
    Public Function ErroresXML(ByVal Nodo As String, ByVal TipoRegistro As String, ByVal correlativo As String) As String
        Dim Linea As String
        ' Each four-quote literal yields a single quote character. For node Precio, record type 2
        ' and correlative 15, the result reads: Error de tipo de datos en el nodo "Precio" de tipo
        ' de registro 2 en el documento correlativo "15", followed by a line break.
        Linea = "Error de tipo de datos en el nodo " & _
        """" & Nodo & """" & _
        " de tipo de registro " & TipoRegistro & _
        " en el documento correlativo " & """" & correlativo & """" & vbCrLf
        Return Linea
    End Function

End Class
