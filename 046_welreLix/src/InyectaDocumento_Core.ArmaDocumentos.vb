Partial Public Class InyectaDocumento_Core

#Region "Metodo Inyecta Documentos"


#Region "Metodo ArmaDocumentos"
    ''' <summary>
    ''' Reads pArchivo, splits each line on sSeparador, and builds one GenDocumento per E line. The
    ''' D (detail), P (payment) and V (value) lines that follow are attached to that document.
    ''' Finished documents are kept in oCollDocumentos, keyed by company, type and Correlativo. The
    ''' first field of a line selects its type; lines of any other type are not mapped. Returns 1
    ''' when the whole file has been read, 2 after an exception and 0 when a Correlativo repeats.
    ''' </summary>
    Public Function ArmaDocumentos(ByVal pArchivo As String, ByVal sSeparador As String) As Integer
        ' DatLinea is declared with 61 slots, but Split returns a new array for every line and
        ' replaces it. The declared size therefore places no limit on how many columns a record
        ' may have. Fields beyond the highest index that a record type reads are ignored.
        Dim DatLinea$(60)
        Dim sDelimitador$ = sSeparador
        Dim lCorrelativo As Long = 0
        ' lResultado starts as Correcto and is changed only in the Catch. Both Exit Function paths
        ' for a repeated Correlativo leave before the Return at the end. The caller then gets the
        ' Integer default, not this variable.
        Dim lResultado As DraviFen.AccesoDatos.SQL.Results = DraviFen.AccesoDatos.SQL.Results.Correcto
        Dim oIDoc As InyectaDocumento_DA = Nothing
        Dim oError As Advertencias
        ' There is one position variable per record type, each typed as an enum from Advertencias.
        ' Each holds the number of the field most recently started for its type and keeps that
        ' value between lines. The Catch uses it to name the failing field with ToString and
        ' passes it to posicion.
        Dim CampoO As Advertencias.EncE = 0
        Dim CampoD As Advertencias.EncD = 0
        Dim CampoP As Advertencias.EncP = 0
        Dim CampoV As Advertencias.EncV = 0
        ' vNewLinea records which record type was started last. It changes only when an E, D, P or
        ' V branch begins, and it is not reset after a record ends. An exception on the next line
        ' before its type branch runs is therefore reported against the previous record, for
        ' example one raised in the validaComillas pass or in the commit of the previous document.
        ' After a complete E line CampoO is 152, so such an error is shown as E field 152.
        Dim vNewLinea As String = "NEW"
        Dim LineaActual As Integer = 0
        ' oCDoc is the open header. D, P and V lines call its DetailsAdd, PagosAdd and ValoresAdd.
        ' A new E line replaces it only after the commit test has run on the old one.
        Dim oCDoc As DraviFen.Comercial.GenDocumento = Nothing
        ' oCDoDe, oCDoPA and oCDoVa are assigned a New object for every D, P and V line, so each
        ' line yields a distinct object. Each variable holds only the most recent one.
        Dim oCDoDe As DraviFen.Comercial.TDocumentoDetalle = Nothing
        Dim oCDoPA As DraviFen.Comercial.TDocumentoPago = Nothing
        Dim oCDoVa As DraviFen.Comercial.TDocumentoValores = Nothing

        ' The collection is replaced on every call, so it only ever holds documents from this
        ' file. After a duplicate or an error, it keeps the documents committed before that point.
        oCollDocumentos = New Collection

        ' The Try covers opening the file as well as every line. A file that cannot be opened
        ' therefore ends in the Catch with result 2, the same way a malformed field does.
        Try

            ' Encoding.Default is the system ANSI code page, so accented text reads correctly only
            ' if the file was saved in that code page.
            Using FlatTms As New Microsoft.VisualBasic.FileIO.TextFieldParser(pArchivo, System.Text.Encoding.Default)

                FlatTms.TextFieldType = (FileIO.FieldType.Delimited)
                ' Only Delimiters(0) is read later. A separator longer than one character still
                ' works, because Split matches the whole string.
                FlatTms.SetDelimiters(sDelimitador)


                ' EndOfData is tested here and again at the bottom of the body. The bottom test
                ' commits the last document on the same pass that reads the final line, before
                ' this condition ends the loop. An empty file never enters the body, so the
                ' collection stays empty and the Correcto result is returned.
                Do Until FlatTms.EndOfData

                    ' ReadLine returns the raw line, so the parser's own field handling is never
                    ' used; SetDelimiters only stores the separator that is read back here. Every
                    ' double quote is stripped before splitting, so a value can never contain the
                    ' separator, quoted or not. The array size comes from the line itself. A
                    ' record shorter than the columns its type reads throws
                    ' IndexOutOfRangeException, which is reported as the first missing field.
                    DatLinea = Split(FlatTms.ReadLine.Replace("""", ""), FlatTms.Delimiters(0))

                    ' A new E line means the previous header and its D, P and V lines are
                    ' complete, so the previous document is committed here, before oCDoc is
                    ' replaced. A document whose Correlativo is 0 or less is not committed at this
                    ' point and is dropped. This test reads the raw first field, before the
                    ' validaComillas pass below. The key joins Empresa, TipoDocto and Correlativo
                    ' with no separator, so "01", "FAV" and 15 give "01FAV15". Collection keys
                    ' compare without regard to case.
                    If Not IsNothing(oCDoc) AndAlso (DatLinea(0) = "E" And oCDoc.Correlativo > 0) Then
                        'grabar

                        If oCollDocumentos.Contains(oCDoc.Empresa & oCDoc.TipoDocto & oCDoc.Correlativo) Then
                            ' A repeated key stops the whole import. Using still disposes the
                            ' parser, and the function returns 0 because no return value has been
                            ' set. Documents committed earlier stay in oCollDocumentos.
                            MsgBox("El Correlativo " + oCDoc.Correlativo + " se encuentra asignado a más de un documento " + oCDoc.TipoDocto + " en el archivo.")
                            Exit Function
                        Else
                            ' Contains has just ruled out this key, so Add cannot fail with a
                            ' duplicate key here. The collection stores a reference to oCDoc. The
                            ' E branch below then assigns a new object to oCDoc, so the stored
                            ' document receives no further changes from later lines.
                            oCollDocumentos.Add(oCDoc, oCDoc.Empresa & oCDoc.TipoDocto & oCDoc.Correlativo)
                        End If

                    End If

                    ' Every field passes through validaComillas before the record is mapped, so
                    ' the conversions below see any replaced text. Only a result of 3 replaces the
                    ' field; any other result keeps the field as split.
                    For i As Integer = 0 To DatLinea.Length - 1
                        ' iRes and sTexto are declared with initializers inside the loop. They are
                        ' reset to 0 and an empty string for each field, so a value left from one
                        ' field cannot carry over to the next.
                        Dim iRes As Integer = 0
                        Dim sTexto As Object = ""

                        ' sTexto starts empty. The result test below decides whether whatever
                        ' sTexto holds after this call is written back into the field.
                        iRes = validaComillas(DatLinea(i), sTexto)

                        If iRes = 3 Then

                            ' sTexto is an Object, so storing it in the String array converts it
                            ' at run time. This compiles only with Option Strict off.
                            DatLinea(i) = sTexto

                        End If

                    Next

                    ' Encabezado E

                    If DatLinea(0) = ("E") Then

                        ' D, P and V lines attach to the most recent E line until the next one, so
                        ' they must come after their header. Before the first E line oCDoc is
                        ' Nothing, and using it throws; the Catch handles that exception.
                        oCDoc = New DraviFen.Comercial.GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)

                        ' vNewLinea and LineaActual are set before any field is read, so an error
                        ' anywhere in the mapping is reported against this record. LineaActual
                        ' counts only E, D, P and V records, not physical lines, so any other line
                        ' in the file makes the reported number smaller than the line's position
                        ' in the file.
                        vNewLinea = "E"
                        LineaActual += 1
                        ' Unlike the detail builder, this one has no maximum capacity, so these
                        ' appends put no length limit on header fields.
                        Dim textoSQLL As New System.Text.StringBuilder(20)

                        ' With evaluates oCDoc once, so every property below is set on the object
                        ' just created. An exception partway leaves that header half filled and
                        ' uncommitted, and the Catch ends the whole import.
                        With oCDoc

                            ' Each field number is stored in CampoO just before its assignment, so
                            ' when a conversion throws, the Catch knows which field failed. A new
                            ' field that skips this step is reported as the field before it.
                            CampoO = 1
                            ' Columns 1, 2 and 3 are the three parts of the collection key. Two E
                            ' lines whose first three columns give the same joined key are treated
                            ' as the same document and stop the import.
                            .Empresa = DatLinea(1)
                            CampoO = 2
                            .TipoDocto = DatLinea(2)
                            CampoO = 3
                            ' Correlativo receives the raw text, and any conversion happens on
                            ' assignment. A blank column gets no 0 default here, unlike
                            ' RefCorrelativo at column 23.
                            .Correlativo = DatLinea(3)
                            CampoO = 4
                            .CtaCte = DatLinea(4)
                            CampoO = 5
                            .Numero = DatLinea(5)
                            CampoO = 6
                            ' Fecha and FechaVcto (columns 6 and 15) take the raw text with no
                            ' empty default. This differs from FechaComprobante and the later date
                            ' columns, which substitute the 1900 literal for a blank.
                            .Fecha = DatLinea(6)
                            CampoO = 7
                            .Proveedor = DatLinea(7)
                            CampoO = 8
                            .Cliente = DatLinea(8)
                            CampoO = 9
                            .Bodega = DatLinea(9)
                            CampoO = 10
                            .Bodega2 = DatLinea(10)
                            CampoO = 11
                            .Local = DatLinea(11)
                            CampoO = 12
                            .Comprador = DatLinea(12)
                            CampoO = 13
                            .Vendedor = DatLinea(13)
                            CampoO = 14
                            .CentroCosto = DatLinea(14)
                            CampoO = 15
                            .FechaVcto = DatLinea(15)
                            CampoO = 16
                            .ListaPrecio = DatLinea(16)
                            CampoO = 17
                            textoSQLL.Append(DatLinea(17))
                            .Analisis = DatLinea(17)
                            CampoO = 18
                            .zona = DatLinea(18)
                            CampoO = 19
                            .TipoCta = DatLinea(19)
                            CampoO = 20
                            .Moneda = DatLinea(20)
                            CampoO = 21
                            ' An empty numeric column becomes 0 instead of failing. A non-empty
                            ' value that does not convert throws and is reported as this field.
                            .Paridad = IIf(DatLinea(21) = "", 0, DatLinea(21))
                            CampoO = 22
                            .RefTipodocto = DatLinea(22)
                            CampoO = 23
                            ' RefCorrelativo follows the same rule as Paridad. IIf always
                            ' evaluates both branches and returns Object, so the text or the 0 is
                            ' converted only when it reaches the property. For a numeric property,
                            ' a value such as 1.5 is read with the current culture's decimal
                            ' separator.
                            .RefCorrelativo = IIf(DatLinea(23) = "", 0, DatLinea(23))
                            CampoO = 24
                            .ReferenciaExterna = DatLinea(24)
                            CampoO = 25
                            ' Neto through TotalIngreso (columns 25 to 30) are each taken
                            ' independently from their own column. This method does not compute
                            ' any of them from the others or from the D lines, so the values stay
                            ' as they appear in the file.
                            .Neto = IIf(DatLinea(25) = "", 0, DatLinea(25))
                            CampoO = 26
                            .Subtotal = IIf(DatLinea(26) = "", 0, DatLinea(26))
                            CampoO = 27
                            .Total = IIf(DatLinea(27) = "", 0, DatLinea(27))
                            CampoO = 28
                            .NetoIngreso = IIf(DatLinea(28) = "", 0, DatLinea(28))
                            CampoO = 29
                            .SubTotalIngreso = IIf(DatLinea(29) = "", 0, DatLinea(29))
                            CampoO = 30
                            .TotalIngreso = IIf(DatLinea(30) = "", 0, DatLinea(30))
                            CampoO = 31
                            ' Centraliza through NroComprobante (columns 31 to 36) take the raw
                            ' text with no empty default, so a blank reaches each property as an
                            ' empty string.
                            .Centraliza = DatLinea(31)
                            CampoO = 32
                            .Valoriza = DatLinea(32)
                            CampoO = 33
                            .costeo = DatLinea(33)
                            CampoO = 34
                            .Aprobacion = DatLinea(34)
                            CampoO = 35
                            .TipoComprobante = DatLinea(35)
                            CampoO = 36
                            .NroComprobante = DatLinea(36)
                            CampoO = 37
                            ' An empty date becomes 01/01/1900, a literal that reads the same in
                            ' day-first and month-first cultures. A non-empty date is parsed by
                            ' CDate using the current culture's date order.
                            .FechaComprobante = CDate(IIf(DatLinea(37) = "", "01/01/1900", DatLinea(37)))
                            CampoO = 38
                            .PeriodoLibro = DatLinea(38)
                            CampoO = 39
                            ' FactorMonto and FactorMontoProyectado (columns 39 and 40) default a
                            ' blank to 0, like the other numeric header columns.
                            .FactorMonto = IIf(DatLinea(39) = "", 0, DatLinea(39))
                            CampoO = 40
                            .FactorMontoProyectado = IIf(DatLinea(40) = "", 0, DatLinea(40))
                            CampoO = 41
                            .TipoCtaCte = DatLinea(41)
                            CampoO = 42
                            .IdCtaCte = DatLinea(42)
                            CampoO = 43
                            .Glosa = DatLinea(43)
                            CampoO = 44
                            .Comentario1 = DatLinea(44)
                            CampoO = 45
                            .Comentario2 = DatLinea(45)
                            CampoO = 46
                            .Comentario3 = DatLinea(46)
                            CampoO = 47
                            .Comentario4 = DatLinea(47)
                            CampoO = 48
                            .Estado = DatLinea(48)
                            CampoO = 49
                            ' FechaEstado follows the FechaComprobante rule: a blank becomes the
                            ' 1900 literal, and CDate parses the result in the current culture.
                            .FechaEstado = CDate(IIf(DatLinea(49) = "", "01/01/1900", DatLinea(49)))
                            CampoO = 50
                            .NroMensaje = IIf(DatLinea(50) = "", 0, DatLinea(50))
                            CampoO = 51
                            .Vigencia = DatLinea(51)
                            CampoO = 52
                            .Emitido = DatLinea(52)
                            CampoO = 53
                            .PorcentajeAsignado = IIf(DatLinea(53) = "", 0, DatLinea(53))
                            CampoO = 54
                            .Adjuntos = DatLinea(54)
                            CampoO = 55
                            .direccion = DatLinea(55)
                            CampoO = 56
                            .Ciudad = DatLinea(56)
                            CampoO = 57
                            .comuna = DatLinea(57)
                            CampoO = 58
                            .EstadoDir = DatLinea(58)
                            CampoO = 59
                            .Pais = DatLinea(59)
                            CampoO = 60
                            .Contacto = DatLinea(60)
                            CampoO = 61
                            ' FechaModif gets the 1900 default but no CDate, so any date
                            ' conversion happens only on assignment. FechaCierre at column 107 and
                            ' FechaAprueba at column 118 behave the same way.
                            .FechaModif = IIf(DatLinea(61) = "", "01/01/1900", DatLinea(61))
                            CampoO = 62
                            .FechaUModif = CDate(IIf(DatLinea(62) = "", "01/01/1900", DatLinea(62)))
                            CampoO = 63
                            .UsuarioModif = DatLinea(63)
                            CampoO = 64
                            ' ComisionCantidad, comisionLPrecio and ComisionMonto (columns 64 to
                            ' 66) default a blank to 0. Hora and Caja, which follow, keep the raw
                            ' text.
                            .ComisionCantidad = IIf(DatLinea(64) = "", 0, DatLinea(64))
                            CampoO = 65
                            .comisionLPrecio = IIf(DatLinea(65) = "", 0, DatLinea(65))
                            CampoO = 66
                            .ComisionMonto = IIf(DatLinea(66) = "", 0, DatLinea(66))
                            CampoO = 67
                            .Hora = DatLinea(67)
                            CampoO = 68
                            .Caja = DatLinea(68)
                            CampoO = 69
                            .Pago = IIf(DatLinea(69) = "", 0, DatLinea(69))
                            CampoO = 70
                            .Donacion = IIf(DatLinea(70) = "", 0, DatLinea(70))
                            CampoO = 71
                            .IdApertura = IIf(DatLinea(71) = "", 0, DatLinea(71))
                            CampoO = 72
                            .DrCondPago = IIf(DatLinea(72) = "", 0, DatLinea(72))
                            CampoO = 73
                            .PorcDr1 = IIf(DatLinea(73) = "", 0, DatLinea(73))
                            CampoO = 74
                            .PorcDr2 = IIf(DatLinea(74) = "", 0, DatLinea(74))
                            CampoO = 75
                            .PorcDr3 = IIf(DatLinea(75) = "", 0, DatLinea(75))
                            CampoO = 76
                            .PorcDr4 = IIf(DatLinea(76) = "", 0, DatLinea(76))
                            CampoO = 77
                            .Multipagina = DatLinea(77)
                            CampoO = 78
                            .NetoBimoneda = IIf(DatLinea(78) = "", 0, DatLinea(78))
                            CampoO = 79
                            .SubtotalBimoneda = IIf(DatLinea(79) = "", 0, DatLinea(79))
                            CampoO = 80
                            .TotalBimoneda = IIf(DatLinea(80) = "", 0, DatLinea(80))
                            CampoO = 81
                            .ParidadBimoneda = IIf(DatLinea(81) = "", 0, DatLinea(81))
                            CampoO = 82
                            .ParidadAdic = IIf(DatLinea(82) = "", 0, DatLinea(82))

                            CampoO = 83
                            ' Remove(0, Length) empties the builder before each Append, so each
                            ' field starts from an empty builder rather than adding to the
                            ' previous one.
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(83))
                            ' TextValue(1) to TextValue(4) come from columns 83 to 86. Column 87
                            ' goes to UsuarioAprueba, and TextValue(5) to TextValue(20) resume at
                            ' column 88. For indexes 5 to 20 the column is the index plus 83, so
                            ' TextValue(12) reads column 95.
                            .TextValue(1) = DatLinea(83)
                            CampoO = 84
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(84))
                            .TextValue(2) = DatLinea(84)
                            CampoO = 85
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(85))
                            .TextValue(3) = DatLinea(85)
                            CampoO = 86
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(86))
                            .TextValue(4) = DatLinea(86)
                            CampoO = 87
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(87))
                            .UsuarioAprueba = DatLinea(87)
                            CampoO = 88
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(88))
                            .TextValue(5) = DatLinea(88)
                            CampoO = 89
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(89))
                            .TextValue(6) = DatLinea(89)
                            CampoO = 90
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(90))
                            .TextValue(7) = DatLinea(90)
                            CampoO = 91
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(91))
                            .TextValue(8) = DatLinea(91)
                            CampoO = 92
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(92))
                            .TextValue(9) = DatLinea(92)
                            CampoO = 93
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(93))
                            .TextValue(10) = DatLinea(93)
                            CampoO = 94
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(94))
                            .TextValue(11) = DatLinea(94)
                            CampoO = 95
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(95))
                            .TextValue(12) = DatLinea(95)
                            CampoO = 96
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(96))
                            .TextValue(13) = DatLinea(96)
                            CampoO = 97
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(97))
                            .TextValue(14) = DatLinea(97)
                            CampoO = 98
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(98))
                            .TextValue(15) = DatLinea(98)
                            CampoO = 99
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(99))
                            .TextValue(16) = DatLinea(99)
                            CampoO = 100
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(100))
                            .TextValue(17) = DatLinea(100)
                            CampoO = 101
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(101))
                            .TextValue(18) = DatLinea(101)
                            CampoO = 102
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(102))
                            .TextValue(19) = DatLinea(102)
                            CampoO = 103
                            textoSQLL.Remove(0, textoSQLL.Length)
                            textoSQLL.Append(DatLinea(103))
                            .TextValue(20) = DatLinea(103)
                            CampoO = 104
                            ' IdFolioSucursal and usuariocierre keep the raw text. SUPER_DR
                            ' defaults a blank to 0, and FechaCierre defaults a blank to the 1900
                            ' literal.
                            .IdFolioSucursal = DatLinea(104)
                            CampoO = 105
                            .SUPER_DR = IIf(DatLinea(105) = "", 0, DatLinea(105))
                            CampoO = 106
                            .usuariocierre = DatLinea(106)
                            CampoO = 107
                            .FechaCierre = IIf(DatLinea(107) = "", "01/01/1900", DatLinea(107))

                            CampoO = 108
                            ' TextValue(21) to TextValue(30) read columns 108 to 117, with the
                            ' column equal to the index plus 87, so TextValue(25) reads column
                            ' 112. These assignments have no builder step.
                            .TextValue(21) = DatLinea(108)
                            CampoO = 109
                            .TextValue(22) = DatLinea(109)
                            CampoO = 110
                            .TextValue(23) = DatLinea(110)
                            CampoO = 111
                            .TextValue(24) = DatLinea(111)
                            CampoO = 112
                            .TextValue(25) = DatLinea(112)
                            CampoO = 113
                            .TextValue(26) = DatLinea(113)
                            CampoO = 114
                            .TextValue(27) = DatLinea(114)
                            CampoO = 115
                            .TextValue(28) = DatLinea(115)
                            CampoO = 116
                            .TextValue(29) = DatLinea(116)
                            CampoO = 117
                            .TextValue(30) = DatLinea(117)

                            CampoO = 118
                            .FechaAprueba = IIf(DatLinea(118) = "", "01/01/1900", DatLinea(118))
                            ' NroImprimir reads column 120 while CampoO still holds 118 from the
                            ' line above, so a failure here is reported as field 118. No
                            ' assignment reads column 119.
                            .NroImprimir = DatLinea(120)
                            ' From here CampoO is one less than the column read. CampoO 120 marks
                            ' column 121 and CampoO 152 marks column 153, so an error in column
                            ' 140 is shown as field 139.
                            CampoO = 120
                            .Telefono = DatLinea(121)
                            CampoO = 121
                            .Fax = DatLinea(122)
                            CampoO = 122
                            .Clasificacion = DatLinea(123)
                            CampoO = 123
                            ' TextValue(31) to TextValue(60) read columns 124 to 153, with the
                            ' column equal to the index plus 93, so TextValue(45) reads column
                            ' 138.
                            .TextValue(31) = DatLinea(124)
                            CampoO = 124
                            .TextValue(32) = DatLinea(125)
                            CampoO = 125
                            .TextValue(33) = DatLinea(126)
                            CampoO = 126
                            .TextValue(34) = DatLinea(127)
                            CampoO = 127
                            .TextValue(35) = DatLinea(128)
                            CampoO = 128
                            .TextValue(36) = DatLinea(129)
                            CampoO = 129
                            .TextValue(37) = DatLinea(130)
                            CampoO = 130
                            .TextValue(38) = DatLinea(131)
                            CampoO = 131
                            .TextValue(39) = DatLinea(132)
                            CampoO = 132
                            .TextValue(40) = DatLinea(133)
                            CampoO = 133
                            .TextValue(41) = DatLinea(134)
                            CampoO = 134
                            .TextValue(42) = DatLinea(135)
                            CampoO = 135
                            .TextValue(43) = DatLinea(136)
                            CampoO = 136
                            .TextValue(44) = DatLinea(137)
                            CampoO = 137
                            .TextValue(45) = DatLinea(138)
                            CampoO = 138
                            .TextValue(46) = DatLinea(139)
                            CampoO = 139
                            .TextValue(47) = DatLinea(140)
                            CampoO = 140
                            .TextValue(48) = DatLinea(141)
                            CampoO = 141
                            .TextValue(49) = DatLinea(142)
                            CampoO = 142
                            .TextValue(50) = DatLinea(143)
                            CampoO = 143
                            .TextValue(51) = DatLinea(144)
                            CampoO = 144
                            .TextValue(52) = DatLinea(145)
                            CampoO = 145
                            .TextValue(53) = DatLinea(146)
                            CampoO = 146
                            .TextValue(54) = DatLinea(147)
                            CampoO = 147
                            .TextValue(55) = DatLinea(148)
                            CampoO = 148
                            .TextValue(56) = DatLinea(149)
                            CampoO = 149
                            .TextValue(57) = DatLinea(150)
                            CampoO = 150
                            .TextValue(58) = DatLinea(151)
                            CampoO = 151
                            .TextValue(59) = DatLinea(152)
                            CampoO = 152
                            ' Column 153 is the highest index an E line uses, so an E record needs
                            ' at least 154 fields after splitting. A shorter record fails at its
                            ' first absent column, and the report shows the CampoO value set just
                            ' before that column.
                            .TextValue(60) = DatLinea(153)

                        End With

                    End If

                    ' Detalle D

                    If DatLinea(0) = ("D") Then

                        ' A new detail object is built for every D line from the same global
                        ' company, connection and timeout values as the header, but without
                        ' gUsuario.
                        oCDoDe = New DraviFen.Comercial.TDocumentoDetalle(gEmpresa, gStrConexion, gTimeOut)

                        ' The D type and count are set before any column is read, so a failure in
                        ' any D column is reported as a D record with this line's count.
                        vNewLinea = "D"
                        LineaActual += 1
                        ' This builder has a maximum capacity of 20. Appending a VALOR or Analisis
                        ' value longer than 20 characters therefore throws
                        ' ArgumentOutOfRangeException, and the Catch reports it as a format error
                        ' on the field being read. For example, a 25-character value in column 64
                        ' is reported as field 64. Each Append follows a Remove that empties the
                        ' builder, so the 20-character limit applies per field, not per line.
                        Dim textoSQLDet As New System.Text.StringBuilder(20, 20)

                        With oCDoDe

                            ' Column 1 of a D line is not read.
                            CampoD = 2
                            .TipoDocto = DatLinea(2)
                            CampoD = 3
                            ' Correlativo, Secuencia and Linea go through CLng with no empty
                            ' default, so these columns must hold a number; a blank throws
                            ' InvalidCastException and is reported as this field. CLng rounds a
                            ' fractional value to the nearest whole number, with halves going to
                            ' the even one.
                            .Correlativo = CLng(DatLinea(3))
                            CampoD = 4
                            ' Secuencia and Linea follow the Correlativo rule. With the current
                            ' culture's decimal separator, 12.5 becomes 12 and 13.5 becomes 14.
                            .Secuencia = CLng(DatLinea(4))
                            CampoD = 5
                            .Linea = CLng(DatLinea(5))
                            CampoD = 6
                            .Producto = DatLinea(6)
                            CampoD = 7
                            ' In columns 7 to 24 every column defaults a blank to 0 except column
                            ' 17, UnidadIngreso, which keeps the raw text.
                            .Cantidad = IIf(DatLinea(7) = "", 0, DatLinea(7))
                            CampoD = 8
                            .Precio = IIf(DatLinea(8) = "", 0, DatLinea(8))
                            CampoD = 9
                            .PorcentajeDr = IIf(DatLinea(9) = "", 0, DatLinea(9))
                            CampoD = 10
                            .SubTotal = IIf(DatLinea(10) = "", 0, DatLinea(10))
                            CampoD = 11
                            .Impuesto = IIf(DatLinea(11) = "", 0, DatLinea(11))
                            CampoD = 12
                            .Neto = IIf(DatLinea(12) = "", 0, DatLinea(12))
                            CampoD = 13
                            .DRGlobal = IIf(DatLinea(13) = "", 0, DatLinea(13))
                            CampoD = 14
                            .Costo = IIf(DatLinea(14) = "", 0, DatLinea(14))
                            CampoD = 15
                            .Total = IIf(DatLinea(15) = "", 0, DatLinea(15))
                            CampoD = 16
                            .PrecioAjustado = IIf(DatLinea(16) = "", 0, DatLinea(16))
                            CampoD = 17
                            .UnidadIngreso = DatLinea(17)
                            CampoD = 18
                            .CantidadIngreso = IIf(DatLinea(18) = "", 0, DatLinea(18))
                            CampoD = 19
                            .PrecioIngreso = IIf(DatLinea(19) = "", 0, DatLinea(19))
                            CampoD = 20
                            .SubTotalIngreso = IIf(DatLinea(20) = "", 0, DatLinea(20))
                            CampoD = 21
                            .ImpuestoIngreso = IIf(DatLinea(21) = "", 0, DatLinea(21))
                            CampoD = 22
                            .NetoIngreso = IIf(DatLinea(22) = "", 0, DatLinea(22))
                            CampoD = 23
                            .DRGlobalIngreso = IIf(DatLinea(23) = "", 0, DatLinea(23))
                            CampoD = 24
                            .TotalIngreso = IIf(DatLinea(24) = "", 0, DatLinea(24))
                            CampoD = 25
                            .Serie = DatLinea(25)
                            CampoD = 26
                            .Lote = DatLinea(26)
                            CampoD = 27
                            ' FechaVcto, FechaEntrega, Fecha and FechaModif on D lines (columns
                            ' 27, 36, 38 and 43) substitute the 1900 literal for a blank but use
                            ' no CDate, so any date conversion happens only on assignment.
                            .FechaVcto = IIf(DatLinea(27) = "", "01/01/1900", DatLinea(27))
                            CampoD = 28
                            .TipoDoctoOrigen = DatLinea(28)
                            CampoD = 29
                            .CorrelativoOrigen = IIf(DatLinea(29) = "", 0, DatLinea(29))
                            CampoD = 30
                            .SecuenciaOrigen = IIf(DatLinea(30) = "", 0, DatLinea(30))
                            CampoD = 31
                            .Bodega = DatLinea(31)
                            CampoD = 32
                            .CentroCosto = DatLinea(32)
                            CampoD = 33
                            .Proceso = DatLinea(33)
                            CampoD = 34
                            .FactorInventario = IIf(DatLinea(34) = "", 0, DatLinea(34))
                            CampoD = 35
                            .FactorInvProyectado = IIf(DatLinea(35) = "", 0, DatLinea(35))
                            CampoD = 36
                            .FechaEntrega = IIf(DatLinea(36) = "", "01/01/1900", DatLinea(36))
                            CampoD = 37
                            .CantidadAsignada = IIf(DatLinea(37) = "", 0, DatLinea(37))
                            CampoD = 38
                            .Fecha = IIf(DatLinea(38) = "", "01/01/1900", DatLinea(38))
                            CampoD = 39
                            .Nivel = IIf(DatLinea(39) = "", 0, DatLinea(39))
                            CampoD = 40
                            .SecciaProceso = IIf(DatLinea(40) = "", 0, DatLinea(40))
                            CampoD = 41
                            .Comentario = DatLinea(41)
                            CampoD = 42
                            .Vigente = DatLinea(42)
                            CampoD = 43
                            .FechaModif = IIf(DatLinea(43) = "", "01/01/1900", DatLinea(43))

                            CampoD = 44
                            ' AUX_VALOR1 to AUX_VALOR20 come from columns 44 to 63, with the
                            ' column equal to the number plus 43. They take the raw text with no
                            ' length check, unlike VALOR1 to VALOR20, which follow.
                            .AUX_VALOR1 = DatLinea(44)
                            CampoD = 45
                            .AUX_VALOR2 = DatLinea(45)
                            CampoD = 46
                            .AUX_VALOR3 = DatLinea(46)
                            CampoD = 47
                            .AUX_VALOR4 = DatLinea(47)
                            CampoD = 48
                            .AUX_VALOR5 = DatLinea(48)
                            CampoD = 49
                            .AUX_VALOR6 = DatLinea(49)
                            CampoD = 50
                            .AUX_VALOR7 = DatLinea(50)
                            CampoD = 51
                            .AUX_VALOR8 = DatLinea(51)
                            CampoD = 52
                            .AUX_VALOR9 = DatLinea(52)
                            CampoD = 53
                            .AUX_VALOR10 = DatLinea(53)
                            CampoD = 54
                            .AUX_VALOR11 = DatLinea(54)
                            CampoD = 55
                            .AUX_VALOR12 = DatLinea(55)
                            CampoD = 56
                            .AUX_VALOR13 = DatLinea(56)
                            CampoD = 57
                            .AUX_VALOR14 = DatLinea(57)
                            CampoD = 58
                            .AUX_VALOR15 = DatLinea(58)
                            CampoD = 59
                            .AUX_VALOR16 = DatLinea(59)
                            CampoD = 60
                            .AUX_VALOR17 = DatLinea(60)
                            CampoD = 61
                            .AUX_VALOR18 = DatLinea(61)
                            CampoD = 62
                            .AUX_VALOR19 = DatLinea(62)
                            CampoD = 63
                            .AUX_VALOR20 = DatLinea(63)

                            CampoD = 64
                            ' VALOR1 to VALOR20 come from columns 64 to 83, with the column equal
                            ' to the number plus 63, so VALOR10 reads column 73. The Append comes
                            ' before the assignment, so when a value is too long the property is
                            ' never set and the Catch ends the import.
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(64))
                            .VALOR1 = DatLinea(64)
                            CampoD = 65
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(65))
                            .VALOR2 = DatLinea(65)
                            CampoD = 66
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(66))
                            .VALOR3 = DatLinea(66)
                            CampoD = 67
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(67))
                            .VALOR4 = DatLinea(67)
                            CampoD = 68
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(68))
                            .VALOR5 = DatLinea(68)
                            CampoD = 69
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(69))
                            .VALOR6 = DatLinea(69)
                            CampoD = 70
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(70))
                            .VALOR7 = DatLinea(70)
                            CampoD = 71
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(71))
                            .VALOR8 = DatLinea(71)
                            CampoD = 72
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(72))
                            .VALOR9 = DatLinea(72)
                            CampoD = 73
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(73))
                            .VALOR10 = DatLinea(73)
                            CampoD = 74
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(74))
                            .VALOR11 = DatLinea(74)
                            CampoD = 75
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(75))
                            .VALOR12 = DatLinea(75)
                            CampoD = 76
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(76))
                            .VALOR13 = DatLinea(76)
                            CampoD = 77
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(77))
                            .VALOR14 = DatLinea(77)
                            CampoD = 78
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(78))
                            .VALOR15 = DatLinea(78)
                            CampoD = 79
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(79))
                            .VALOR16 = DatLinea(79)
                            CampoD = 80
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(80))
                            .VALOR17 = DatLinea(80)
                            CampoD = 81
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(81))
                            .VALOR18 = DatLinea(81)
                            CampoD = 82
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(82))
                            .VALOR19 = DatLinea(82)
                            CampoD = 83
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(83))
                            .VALOR20 = DatLinea(83)

                            CampoD = 84
                            ' CUP defaults a blank to 0. Columns 85 to 95, which follow, are text
                            ' with no default.
                            .CUP = IIf(DatLinea(84) = "", 0, DatLinea(84))
                            CampoD = 85
                            .Ubicacion = DatLinea(85)
                            CampoD = 86
                            .Ubicacion2 = DatLinea(86)
                            CampoD = 87
                            .Cuenta = DatLinea(87)
                            CampoD = 88
                            .RFGrupo1 = DatLinea(88)
                            CampoD = 89
                            .RFGrupo2 = DatLinea(89)
                            CampoD = 90
                            .RFGrupo3 = DatLinea(90)
                            CampoD = 91
                            .Estado_Prod = DatLinea(91)
                            CampoD = 92
                            .Placa = DatLinea(92)
                            CampoD = 93
                            .Transportista = DatLinea(93)
                            CampoD = 94
                            .TipoPallet = DatLinea(94)
                            CampoD = 95
                            .TipoCaja = DatLinea(95)
                            CampoD = 96
                            ' FactorImpto has no empty default, so a blank tax factor stops the
                            ' import at this field.
                            .FactorImpto = CDbl(DatLinea(96))
                            CampoD = 97
                            .SeriePrint = DatLinea(97)
                            ' From here CampoD runs ahead of the column read: CampoD 102 marks
                            ' column 98 and CampoD 108 marks column 104, so an error in column 100
                            ' is shown as field 104. CampoD is never assigned the values 98 to
                            ' 101.
                            CampoD = 102
                            .PrecioBimoneda = IIf(DatLinea(98) = "", 0, DatLinea(98))
                            CampoD = 103
                            .SubTotalBimoneda = IIf(DatLinea(99) = "", 0, DatLinea(99))
                            CampoD = 104
                            .ImpuestoBimoneda = IIf(DatLinea(100) = "", 0, DatLinea(100))
                            CampoD = 105
                            .NetoBimoneda = IIf(DatLinea(101) = "", 0, DatLinea(101))
                            CampoD = 106
                            .DrGlobalBimoneda = IIf(DatLinea(102) = "", 0, DatLinea(102))
                            CampoD = 107
                            .TotalBimoneda = IIf(DatLinea(103) = "", 0, DatLinea(103))
                            CampoD = 108
                            .PrecioListaP = IIf(DatLinea(104) = "", 0, DatLinea(104))

                            ' The Analisis block then runs one behind the column read: CampoD 104
                            ' marks column 105 and CampoD 120 marks column 121. The numbers 104 to
                            ' 108 are therefore each reported for two different columns, one in
                            ' the Bimoneda block above and one here.
                            CampoD = 104
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(105))
                            ' Analisis1 to Analisis17 read columns 105 to 121, with the column
                            ' equal to the number plus 104. Analisis18 to Analisis20 read columns
                            ' 122 to 124 under the same 20-character check.
                            .Analisis1 = DatLinea(105)
                            CampoD = 105
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(106))
                            .Analisis2 = DatLinea(106)
                            CampoD = 106
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(107))
                            .Analisis3 = DatLinea(107)
                            CampoD = 107
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(108))
                            .Analisis4 = DatLinea(108)
                            CampoD = 108
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(109))
                            .Analisis5 = DatLinea(109)
                            CampoD = 109
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(110))
                            .Analisis6 = DatLinea(110)
                            CampoD = 110
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(111))
                            .Analisis7 = DatLinea(111)
                            CampoD = 111
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(112))
                            .Analisis8 = DatLinea(112)
                            CampoD = 112
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(113))
                            .Analisis9 = DatLinea(113)
                            CampoD = 113
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(114))
                            .Analisis10 = DatLinea(114)
                            CampoD = 114
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(115))
                            .Analisis11 = DatLinea(115)
                            CampoD = 115
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(116))
                            .Analisis12 = DatLinea(116)
                            CampoD = 116
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(117))
                            .Analisis13 = DatLinea(117)
                            CampoD = 117
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(118))
                            .Analisis14 = DatLinea(118)
                            CampoD = 118
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(119))
                            .Analisis15 = DatLinea(119)
                            CampoD = 119
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(120))
                            .Analisis16 = DatLinea(120)
                            CampoD = 120
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(121))
                            .Analisis17 = DatLinea(121)
                            ' CampoD is never assigned 121. From this line on, CampoD again equals
                            ' the column read.
                            CampoD = 122
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(122))
                            .Analisis18 = DatLinea(122)
                            CampoD = 123
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(123))
                            .Analisis19 = DatLinea(123)
                            CampoD = 124
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(124))
                            .Analisis20 = DatLinea(124)
                            CampoD = 125
                            ' UniMedDynamic defaults a blank to 0. ProdAlias, LoteDestino,
                            ' SerieDestino and DoctoOrigenVal keep the raw text.
                            .UniMedDynamic = IIf(DatLinea(125) = "", 0, DatLinea(125))
                            CampoD = 126
                            .ProdAlias = DatLinea(126)
                            CampoD = 127
                            ' FechaVigenciaLP is the only D date passed through CDate, so it is
                            ' parsed in the current culture's date order before assignment.
                            .FechaVigenciaLP = CDate(IIf(DatLinea(127) = "", "01/01/1900", DatLinea(127)))
                            CampoD = 128
                            .LoteDestino = DatLinea(128)
                            CampoD = 129
                            .SerieDestino = DatLinea(129)
                            CampoD = 130
                            .DoctoOrigenVal = DatLinea(130)
                            CampoD = 131
                            ' DRGlobal1 to DRGlobal5 and their Ingreso and Bimoneda forms (columns
                            ' 131 to 145) default a blank to 0. Each group of five is consecutive,
                            ' so DRGlobal3Ingreso reads column 138.
                            .DRGlobal1 = IIf(DatLinea(131) = "", 0, DatLinea(131))
                            CampoD = 132
                            .DRGlobal2 = IIf(DatLinea(132) = "", 0, DatLinea(132))
                            CampoD = 133
                            .DRGlobal3 = IIf(DatLinea(133) = "", 0, DatLinea(133))
                            CampoD = 134
                            .DRGlobal4 = IIf(DatLinea(134) = "", 0, DatLinea(134))
                            CampoD = 135
                            .DRGlobal5 = IIf(DatLinea(135) = "", 0, DatLinea(135))
                            CampoD = 136
                            .DRGlobal1Ingreso = IIf(DatLinea(136) = "", 0, DatLinea(136))
                            CampoD = 137
                            .DRGlobal2Ingreso = IIf(DatLinea(137) = "", 0, DatLinea(137))
                            CampoD = 138
                            .DRGlobal3Ingreso = IIf(DatLinea(138) = "", 0, DatLinea(138))
                            CampoD = 139
                            .DRGlobal4Ingreso = IIf(DatLinea(139) = "", 0, DatLinea(139))
                            CampoD = 140
                            .DRGlobal5Ingreso = IIf(DatLinea(140) = "", 0, DatLinea(140))
                            CampoD = 141
                            .DRGlobal1Bimoneda = IIf(DatLinea(141) = "", 0, DatLinea(141))
                            CampoD = 142
                            .DRGlobal2Bimoneda = IIf(DatLinea(142) = "", 0, DatLinea(142))
                            CampoD = 143
                            .DRGlobal3Bimoneda = IIf(DatLinea(143) = "", 0, DatLinea(143))
                            CampoD = 144
                            .DRGlobal4Bimoneda = IIf(DatLinea(144) = "", 0, DatLinea(144))
                            CampoD = 145
                            .DRGlobal5Bimoneda = IIf(DatLinea(145) = "", 0, DatLinea(145))
                            CampoD = 146
                            ' PorcentajeDr2 to PorcentajeDr5 read columns 146 to 149, while
                            ' PorcentajeDr came from column 9. ValPorcentajeDr1 to 5 and their
                            ' Ingreso and Bimoneda forms follow in groups of five from column 150,
                            ' so ValPorcentajeDr4Bimoneda reads column 163.
                            .PorcentajeDr2 = IIf(DatLinea(146) = "", 0, DatLinea(146))
                            CampoD = 147
                            .PorcentajeDr3 = IIf(DatLinea(147) = "", 0, DatLinea(147))
                            CampoD = 148
                            .PorcentajeDr4 = IIf(DatLinea(148) = "", 0, DatLinea(148))
                            CampoD = 149
                            .PorcentajeDr5 = IIf(DatLinea(149) = "", 0, DatLinea(149))
                            CampoD = 150
                            .ValPorcentajeDr1 = IIf(DatLinea(150) = "", 0, DatLinea(150))
                            CampoD = 151
                            .ValPorcentajeDr2 = IIf(DatLinea(151) = "", 0, DatLinea(151))
                            CampoD = 152
                            .ValPorcentajeDr3 = IIf(DatLinea(152) = "", 0, DatLinea(152))
                            CampoD = 153
                            .ValPorcentajeDr4 = IIf(DatLinea(153) = "", 0, DatLinea(153))
                            CampoD = 154
                            .ValPorcentajeDr5 = IIf(DatLinea(154) = "", 0, DatLinea(154))
                            CampoD = 155
                            .ValPorcentajeDr1Ingreso = IIf(DatLinea(155) = "", 0, DatLinea(155))
                            CampoD = 156
                            .ValPorcentajeDr2Ingreso = IIf(DatLinea(156) = "", 0, DatLinea(156))
                            CampoD = 157
                            .ValPorcentajeDr3Ingreso = IIf(DatLinea(157) = "", 0, DatLinea(157))
                            CampoD = 158
                            .ValPorcentajeDr4Ingreso = IIf(DatLinea(158) = "", 0, DatLinea(158))
                            CampoD = 159
                            .ValPorcentajeDr5Ingreso = IIf(DatLinea(159) = "", 0, DatLinea(159))
                            CampoD = 160
                            .ValPorcentajeDr1Bimoneda = IIf(DatLinea(160) = "", 0, DatLinea(160))
                            CampoD = 161
                            .ValPorcentajeDr2Bimoneda = IIf(DatLinea(161) = "", 0, DatLinea(161))
                            CampoD = 162
                            .ValPorcentajeDr3Bimoneda = IIf(DatLinea(162) = "", 0, DatLinea(162))
                            CampoD = 163
                            .ValPorcentajeDr4Bimoneda = IIf(DatLinea(163) = "", 0, DatLinea(163))
                            CampoD = 164
                            .ValPorcentajeDr5Bimoneda = IIf(DatLinea(164) = "", 0, DatLinea(164))
                            CampoD = 165
                            ' CostoBimoneda, CupBimoneda and MontoAsignado (columns 165 to 167)
                            ' default a blank to 0.
                            .CostoBimoneda = IIf(DatLinea(165) = "", 0, DatLinea(165))
                            CampoD = 166
                            .CupBimoneda = IIf(DatLinea(166) = "", 0, DatLinea(166))
                            CampoD = 167
                            .MontoAsignado = IIf(DatLinea(167) = "", 0, DatLinea(167))

                            CampoD = 168
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(168))
                            ' Analisis21 to Analisis30 read columns 168 to 177, with the column
                            ' equal to the number plus 147, under the same 20-character check.
                            ' CampoD equals the column throughout.
                            .Analisis21 = DatLinea(168)
                            CampoD = 169
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(169))
                            .Analisis22 = DatLinea(169)
                            CampoD = 170
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(170))
                            .Analisis23 = DatLinea(170)
                            CampoD = 171
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(171))
                            .Analisis24 = DatLinea(171)
                            CampoD = 172
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(172))
                            .Analisis25 = DatLinea(172)
                            CampoD = 173
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(173))
                            .Analisis26 = DatLinea(173)
                            CampoD = 174
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(174))
                            .Analisis27 = DatLinea(174)
                            CampoD = 175
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(175))
                            .Analisis28 = DatLinea(175)
                            CampoD = 176
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(176))
                            .Analisis29 = DatLinea(176)
                            CampoD = 177
                            textoSQLDet.Remove(0, textoSQLDet.Length)
                            textoSQLDet.Append(DatLinea(177))
                            .Analisis30 = DatLinea(177)
                            CampoD = 178
                            .Receta = DatLinea(178)
                            CampoD = 179
                            ' These four columns are required numbers; CLng rejects an empty
                            ' value.
                            .CuotaContrato = CLng(DatLinea(179))
                            CampoD = 180
                            .SecuenciaKit = CLng(DatLinea(180))
                            CampoD = 181
                            .idDoctoDet = CLng(DatLinea(181))
                            CampoD = 182
                            .idDocto = CLng(DatLinea(182))
                            CampoD = 183
                            ' MontoAsignadoIngreso at column 183 has no empty default, unlike
                            ' MontoAsignado at column 167, so a blank reaches the property as an
                            ' empty string.
                            .MontoAsignadoIngreso = DatLinea(183)
                            CampoD = 184
                            .OrigenIngreso = DatLinea(184)
                            CampoD = 185
                            ' Column 185 is the highest index a D line uses, so a D record needs
                            ' at least 186 fields after splitting.
                            .OrigenCodigo = DatLinea(185)
                        End With

                        ' The detail joins the header that is currently open, whatever TipoDocto
                        ' and Correlativo the D line itself carries.
                        oCDoc.DetailsAdd(oCDoDe)

                    End If

                    ' Pagos P

                    If DatLinea(0) = ("P") Then

                        ' The payment is built with the open header's TipoDocto and Correlativo.
                        ' Columns 2 and 3 then assign those two properties from the line itself,
                        ' and the payment is attached to the open header either way.
                        oCDoPA = New DraviFen.Comercial.TDocumentoPago(gEmpresa, gStrConexion, oCDoc.TipoDocto, oCDoc.Correlativo, gTimeOut)

                        ' As on D lines, the P type and count are set before any column is read.
                        ' An exception thrown by the constructor above comes earlier, so it is
                        ' reported against the previous record's type and field.
                        vNewLinea = "P"
                        LineaActual += 1

                        With oCDoPA
                            CampoP = 1
                            ' Unlike D lines, P and V lines read column 1 into the record's
                            ' Empresa.
                            .Empresa = DatLinea(1)
                            CampoP = 2
                            .TipoDocto = DatLinea(2)
                            CampoP = 3
                            ' Correlativo, Linea and LineaTipo go through CLng or CDbl with no
                            ' empty default, so blank columns throw here.
                            .Correlativo = CLng(DatLinea(3))
                            CampoP = 4
                            ' Linea is converted with CDbl, so a fractional value such as 2.5 is
                            ' kept, whereas Correlativo above is rounded by CLng.
                            .Linea = CDbl(DatLinea(4))
                            CampoP = 5
                            .CodigoPago = DatLinea(5)
                            CampoP = 6
                            .TipoPago = DatLinea(6)
                            CampoP = 7
                            ' FechaVcto here has no 1900 default, unlike FechaVctoTarjeta and
                            ' FechaVctoDocto at columns 18 and 20.
                            .FechaVcto = DatLinea(7)
                            CampoP = 8
                            ' Monto, MontoIngreso, MontoBimoneda, AjusteBimoneda and MontoPago
                            ' keep the raw text with no blank default. Only ParidadPago and
                            ' ValorGenerico, at columns 25 and 26, default a blank to 0.
                            .Monto = DatLinea(8)
                            CampoP = 9
                            .MontoIngreso = DatLinea(9)
                            CampoP = 10
                            .TipoDoctoPago = DatLinea(10)
                            CampoP = 11
                            .NroDoctoPago = DatLinea(11)
                            CampoP = 12
                            .Cuenta = DatLinea(12)
                            CampoP = 13
                            .MontoBimoneda = DatLinea(13)
                            CampoP = 14
                            .AjusteBimoneda = DatLinea(14)
                            CampoP = 15
                            .Entidad = DatLinea(15)
                            CampoP = 16
                            .NumAutoriza = DatLinea(16)
                            CampoP = 17
                            .CuentaPago = DatLinea(17)
                            CampoP = 18
                            .FechaVctoTarjeta = IIf(DatLinea(18) = "", "01/01/1900", DatLinea(18))
                            CampoP = 19
                            .PropietarioTarjeta = DatLinea(19)
                            CampoP = 20
                            .FechaVctoDocto = IIf(DatLinea(20) = "", "01/01/1900", DatLinea(20))
                            CampoP = 21
                            .RutComprador = DatLinea(21)
                            CampoP = 22
                            .RutGirador = DatLinea(22)
                            CampoP = 23
                            .MonedaPago = DatLinea(23)
                            CampoP = 24
                            .MontoPago = DatLinea(24)
                            CampoP = 25
                            .ParidadPago = IIf(DatLinea(25) = "", 0, DatLinea(25))
                            CampoP = 26
                            .ValorGenerico = IIf(DatLinea(26) = "", 0, DatLinea(26))
                            CampoP = 27
                            ' Column 27 is the last one a P line reads, so a P record needs at
                            ' least 28 fields after splitting.
                            .LineaTipo = CDbl(DatLinea(27))
                        End With
                        ' PagosAdd runs only after every P column has been mapped. A P line that
                        ' fails is therefore never attached before the Catch ends the import.
                        oCDoc.PagosAdd(oCDoPA)
                    End If

                    ' Valores V

                    If DatLinea(0) = ("V") Then

                        ' Built with the open header's TipoDocto and Correlativo. Columns 2 and 3
                        ' then assign them from the line, and the value is attached to the open
                        ' header either way.
                        oCDoVa = New DraviFen.Comercial.TDocumentoValores(gEmpresa, gStrConexion, oCDoc.TipoDocto, oCDoc.Correlativo, gTimeOut)

                        ' The V type and count are set before column 1 is read, so every V column
                        ' failure is reported as a V record.
                        vNewLinea = "V"
                        LineaActual += 1

                        With oCDoVa
                            CampoV = 1
                            .Empresa = DatLinea(1)
                            CampoV = 2
                            .TipoDocto = DatLinea(2)
                            CampoV = 3
                            ' Correlativo, Orden and Factor must be numeric; a blank column
                            ' throws.
                            .Correlativo = CLng(DatLinea(3))
                            CampoV = 4
                            .Nombre = DatLinea(4)
                            CampoV = 5
                            ' Orden and Factor use CDbl, so fractional values are kept, whereas
                            ' Correlativo above is rounded by CLng.
                            .Orden = CDbl(DatLinea(5))
                            CampoV = 6
                            .Factor = CDbl(DatLinea(6))
                            CampoV = 7
                            ' Monto through AjusteBimoneda (columns 7 to 14), including Texto and
                            ' Porcentaje, take the raw text with no blank default.
                            .Monto = DatLinea(7)
                            CampoV = 8
                            .MontoIngreso = DatLinea(8)
                            CampoV = 9
                            .Ajuste = DatLinea(9)
                            CampoV = 10
                            .AjusteIngreso = DatLinea(10)
                            CampoV = 11
                            .Texto = DatLinea(11)
                            CampoV = 12
                            .Porcentaje = DatLinea(12)
                            CampoV = 13
                            .MontoBimoneda = DatLinea(13)
                            CampoV = 14
                            ' Column 14 is the last one a V line reads, so a V record needs at
                            ' least 15 fields after splitting.
                            .AjusteBimoneda = DatLinea(14)
                        End With
                        ' ValoresAdd runs only after the whole V line has been mapped, so a
                        ' failing V line is never attached.
                        oCDoc.ValoresAdd(oCDoVa)
                    End If
                    ' The last document has no following E line to commit it, so it is added once
                    ' the final line has been mapped. A repeated key stops the import as above.
                    If FlatTms.EndOfData Then
                        ' This commit does not test Correlativo > 0, unlike the commit on an E
                        ' line, so the last document is added even when its Correlativo is 0 or
                        ' less. Contains is checked first so that Add cannot fail on a repeated
                        ' key.
                        If oCollDocumentos.Contains(oCDoc.Empresa & oCDoc.TipoDocto & oCDoc.Correlativo) Then
                            ' This message joins its parts with &, which turns each value into
                            ' text.
                            MsgBox("El Correlativo " & oCDoc.Correlativo & " se encuentra asignado a más de un documento " & oCDoc.TipoDocto & " en el archivo.")
                            Exit Function
                        End If
                        ' After this Add, EndOfData is already true, so the loop condition ends
                        ' the loop on its next test.
                        oCollDocumentos.Add(oCDoc, oCDoc.Empresa & oCDoc.TipoDocto & oCDoc.Correlativo)
                    End If

                Loop

                ' Close releases the file, and End Using then disposes the parser.
                FlatTms.Close()

            End Using

            ' Reaching this line means every line was mapped and no repeated key was found.
            lResultado = DraviFen.AccesoDatos.SQL.Results.Correcto

        Catch oExc As Exception

            ' Only the most recently started record type is reported. An error before the first E,
            ' D, P or V record leaves vNewLinea as "NEW", so no message is shown, for example when
            ' the file cannot be opened. The function still returns 2.
            oError = New Advertencias

            ' The four If blocks test the same variable, so at most one message is shown for each
            ' failure.
            If vNewLinea = "E" Then

                ' ToString on the enum gives the member name when one matches the number, and the
                ' number otherwise.
                Dim sCampo As String = CampoO.ToString

                ' Str reserves a leading space for the sign, so the line number appears after an
                ' extra blank.
                MsgBox("El campo " & sCampo & "  No cumple con el formato : " & vbCr & vbCr & _
                       "Linea : " & Str(LineaActual) & vbCr & _
                       "Tipo de Registro : E " & vbCr & _
                       "Columna Archivo Excel : " & oError.posicion(CampoO))
            End If

            ' The D message reports CampoD, which in the Bimoneda and Analisis stretches can
            ' differ from the column that was being read when the failure happened.
            If vNewLinea = "D" Then

                ' Detalle D

                Dim sCampo As String = CampoD.ToString

                MsgBox("El campo " & sCampo & "  No cumple con el formato : " & vbCr & vbCr & _
                       "Linea : " & Str(LineaActual) & vbCr & _
                       "Tipo de Registro : D  " & vbCr & _
                       "Columna Archivo Excel : " & oError.posicion(CampoD))

            End If

            ' For P records, CampoP always equals the column read, so the reported field matches
            ' the failing column.
            If vNewLinea = "P" Then

                ' Detalle P

                Dim sCampo As String = CampoP.ToString

                MsgBox("El campo " & sCampo & "  No cumple con el formato : " & vbCr & vbCr & _
                       "Linea : " & Str(LineaActual) & vbCr & _
                       "Tipo de Registro : P  " & vbCr & _
                       "Columna Archivo Excel : " & oError.posicion(CampoP))
            End If

            ' For V records, CampoV also equals the column read throughout.
            If vNewLinea = "V" Then

                Dim sCampo As String = CampoV.ToString

                MsgBox("El campo " & sCampo & "  No cumple con el formato : " & vbCr & vbCr & _
                       "Linea : " & Str(LineaActual) & vbCr & _
                       "Tipo de Registro : V  " & vbCr & _
                       "Columna Archivo Excel : " & oError.posicion(CampoV))
            End If

            ' Any exception ends the import with 2, including errors that are not field format
            ' problems.
            lResultado = DraviFen.AccesoDatos.SQL.Results.Err

        End Try

        ' CInt turns the Results value into the Integer the caller receives. This Return is
        ' reached from the normal path and from the Catch, but not from either Exit Function.
        Return CInt(lResultado)

    End Function
#End Region
#End Region

End Class
