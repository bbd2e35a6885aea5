' Keeps commercial settings behind IParamGeneralComercial: scalar settings, lookup collections,
' and DataTables that back the stock, alternative, series, lot and document grids. Every loader
' creates a fresh elvavelDA_ParamGeneralesComercial, points its ParamGeneralesComercialERP at the
' elvavelComercial passed in, calls one Load or Verificar method, and then reads the DA's ReturnDS
' or its one-character status. Status codes are compared with ReturnVac, ReturnOk and ReturnErr,
' and most loaders show a modal MsgBox on error or empty results before returning the code.
' Collection loaders fill a new Collection with one blank item per result row, then hand the
' DataSet to a matching CargarColeccion call. Many setters route values through FunGeneral.Text2Vb
' and the shared varValue field.
Imports ElvavelGeneral.ElvavelGeneral

Imports elvavelParamGeneralesComercialCE
Imports elvavelComercialDataAccess.elvavelDA_ParamGeneralesComercial

''' <summary>
''' Holds the commercial parameters behind IParamGeneralComercial. The Leer* methods that take a
''' elvavelComercial argument rebuild collections on that argument. The DtGr* tables, Stock, pVerifOK,
''' fechaServidor, FechaApertura and DoctoUbicaciones are written on the instance the method is
''' called on. Both sets end up together only when the argument and the instance are the same
''' object.
''' </summary>
Public Class elvavelComercial
    Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial

    Private pEmpresa As String
    Public Property Empresa As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Empresa
        Get
            Return pEmpresa
        End Get
        Set(x As String)
            ' Text2Vb gets type code 8, which ConfigTipoDato also uses for "String", plus 20 as
            ' its fourth argument. Its Boolean result is ignored here, so whatever it left in
            ' varValue is stored either way.
            FunGeneral.Text2Vb(x, 8, varValue, 20)
            pEmpresa = varValue
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as given, with no conversion; Nothing is kept as Nothing.
    ''' </summary>
    Private pConexionGL As SqlClient.SqlConnection
    Public Property ConexionGL As SqlClient.SqlConnection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ConexionGL
        Get
            Return pConexionGL
        End Get
        Set(x As SqlClient.SqlConnection)
            pConexionGL = x
        End Set
    End Property
    Private pSysAjustemax As Int32
    Public Property SysAjustemax As Int32 Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.SysAjustemax
        Get
            Return pSysAjustemax
        End Get
        Set(x As Int32)
            ' Type code 3 with no fourth argument; varValue is an Object, so its content is
            ' converted to Int32 when it is assigned to the field.
            FunGeneral.Text2Vb(x, 3, varValue)
            pSysAjustemax = varValue
        End Set
    End Property

    Private pImpFiscalSWAutocorte As String
    Public Property ImpFiscalSWAutocorte As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalSWAutocorte
        Get
            Return pImpFiscalSWAutocorte
        End Get
        Set(x As String)
            ' Same string code 8 as Empresa, but with 1 as the fourth argument;
            ' ImpFiscalSWSubtotal below uses the same pair.
            FunGeneral.Text2Vb(x, 8, varValue, 1)
            pImpFiscalSWAutocorte = varValue
        End Set
    End Property

    Private pImpFiscalSWSubtotal As String
    Public Property ImpFiscalSWSubtotal As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalSWSubtotal
        Get
            Return pImpFiscalSWSubtotal
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue, 1)
            pImpFiscalSWSubtotal = varValue
        End Set
    End Property

    ''' <summary>
    ''' Boolean settings such as this one are stored directly and never pass through Text2Vb.
    ''' </summary>
    Private pOrsanValidaCheque As Boolean
    Public Property OrsanValidaCheque As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanValidaCheque
        Get
            Return pOrsanValidaCheque
        End Get
        Set(x As Boolean)
            pOrsanValidaCheque = x
        End Set
    End Property

    Private pOrsanOrigen As String
    Public Property OrsanOrigen As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanOrigen
        Get
            Return pOrsanOrigen
        End Get
        Set(x As String)
            ' String code 8 with no fourth argument, unlike Empresa; OrsanUsuario, OrsanPassword,
            ' OrsanSubcontrato, ServerPort, OrsanDireccionIP and MonedaBase use the same call.
            FunGeneral.Text2Vb(x, 8, varValue)
            pOrsanOrigen = varValue
        End Set
    End Property

    Private pOrsanUsuario As String
    Public Property OrsanUsuario As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanUsuario
        Get
            Return pOrsanUsuario
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pOrsanUsuario = varValue
        End Set
    End Property

    Private pOrsanPassword As String
    Public Property OrsanPassword As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanPassword
        Get
            Return pOrsanPassword
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pOrsanPassword = varValue
        End Set
    End Property

    Private pOrsanSubcontrato As String
    Public Property OrsanSubcontrato As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanSubcontrato
        Get
            Return pOrsanSubcontrato
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pOrsanSubcontrato = varValue
        End Set
    End Property

    Private pServerPort As String
    Public Property ServerPort As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ServerPort
        Get
            Return pServerPort
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pServerPort = varValue
        End Set
    End Property

    Private pOrsanDireccionIP As String
    Public Property OrsanDireccionIP As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.OrsanDireccionIP
        Get
            Return pOrsanDireccionIP
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pOrsanDireccionIP = varValue
        End Set
    End Property

    ''' <summary>
    ''' Replaced as a whole by LeerMonedas, on that method's argument rather than necessarily on
    ''' this instance.
    ''' </summary>
    Private pMonedas As Collection
    Public Property Monedas As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Monedas

        Get
            Return pMonedas
        End Get
        Set(x As Collection)
            pMonedas = x
        End Set
    End Property

    ''' <summary>
    ''' Loads the currency rows, replaces paramComercial.Monedas with one empty elvavelMonedas per
    ''' row, and then passes the DataSet to CargarColeccionMonedas. Because the DA holds the same
    ''' paramComercial object, the fill call sees the freshly built collection.
    ''' </summary>
    Public Sub LeerMonedas(paramComercial As elvavelComercial)
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsMonedas As DataSet

        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        ' The return value of LoadMonedas is not examined, so the loop below depends on ReturnDS
        ' holding a DataSet with at least one table.
        da.LoadMonedas()
        'Leer las monedas y las cargo en el colectivo de monedas
        dsMonedas = da.ReturnDS
        paramComercial.Monedas = New Collection
        ' The loop runs from 1 to the row count, so it covers every row: three rows give three
        ' items, and zero rows leave Monedas as a new empty Collection.
        For MLoop = 1 To dsMonedas.Tables(0).Rows.Count
            Dim busq As New elvavelMonedas
            paramComercial.Monedas.Add(busq)
        Next
        da.ParamGeneralesComercialERP = paramComercial
        da.CargarColeccionMonedas(dsMonedas)

    End Sub

    Private pMonedaBase As String

    Public Property MonedaBase As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.MonedaBase

        Get
            Return pMonedaBase
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue)
            pMonedaBase = varValue
        End Set
    End Property
    ''' <summary>
    ''' Returns only the status code. On an error or empty result it first shows a message that
    ''' includes the DA's Mierror text. Icons differ: Critical for an error, Information for an
    ''' empty result.
    ''' </summary>
    Public Function LeerMonedaBase(param As elvavelComercial) As Char
        Dim monedaCodigoBase As String
        Dim daParamComer As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String = ""
        'Le paso la conexión al Data Access Object
        daParamComer.ParamGeneralesComercialERP = param
        'Leer la moneda base
        Select Case daParamComer.LoadMonedaBase(Mierror)
            ' ReturnErr and the other codes are instance fields, not constants. Select Case
            ' therefore compares the DA's Char against their current values.
            Case ReturnErr
                'Ocurrió un error al acceder a la moneda base
                MsgBox("Error al obtener los datos de Moneda Base: " & Mierror, MsgBoxStyle.Critical, "Moneda Base")
                Return ReturnErr
            Case ReturnVac
                'No existe moneda base
                MsgBox("No existe moneda base:" & Mierror, MsgBoxStyle.Information, "Moneda Base")
                Return ReturnVac
            ' Any code other than ReturnErr or ReturnVac counts as success, with no message shown.
            Case Else
                Return ReturnOk
        End Select

    End Function

    Private pBimoneda As String
    Public Property Bimoneda As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Bimoneda
        Get
            Return pBimoneda
        End Get
        Set(x As String)
            pBimoneda = x
        End Set
    End Property
    ''' <summary>
    ''' Follows the same flow as LeerMonedaBase but uses LoadBimoneda. Mierror starts as Nothing
    ''' here, and the &amp; operator treats Nothing as empty text inside the message.
    ''' </summary>
    Public Function LeerBimoneda(param As elvavelComercial) As Char
        Dim monedaCodigoBase As String
        Dim daParamComer As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        'Le paso la conexión al Data Access Object
        daParamComer.ParamGeneralesComercialERP = param
        'Leer la bimoneda
        Select Case daParamComer.LoadBimoneda(Mierror)
            Case ReturnErr
                'Ocurrió un error al acceder a la bimoneda
                MsgBox("Error al obtener los datos de Moneda Base: " & Mierror, MsgBoxStyle.Critical, "Moneda Base")
                Return ReturnErr
            Case ReturnVac
                'No existe bimoneda
                MsgBox("No existe moneda base:" & Mierror, MsgBoxStyle.Information, "Personal")
                Return ReturnVac
            Case Else
                Return ReturnOk
        End Select

    End Function



    Private pImpuestos As Collection
    Public Property Impuestos As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Impuestos

        Get
            Return pImpuestos
        End Get
        Set(x As Collection)
            pImpuestos = x
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other collection loaders, this method forwards fecha and ColVigencia to
    ''' CargarColeccionImpuestos. It never reads CollVigencia itself. To use the vigencia rows built
    ''' by LeerVigenciaImpuestos, a caller must run that method first and pass CollVigencia in.
    ''' </summary>
    Public Sub LeerImpuestos(ParamComercial As elvavelComercial, ColVigencia As Collection, fecha As Date)
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsimpuesto As DataSet

        da.ParamGeneralesComercialERP = ParamComercial


        'Leer los Impuestos y carga el colectivo
        da.LoadImpuestos()
        dsimpuesto = da.ReturnDS
        ' The collection is created and sized before the fill call, so CargarColeccionImpuestos
        ' receives exactly one elvavelImpuestos per row of table 0.
        ParamComercial.Impuestos = New Collection
        For MLoop = 1 To dsimpuesto.Tables(0).Rows.Count
            Dim busq As New elvavelImpuestos
            ParamComercial.Impuestos.Add(busq)

        Next
        da.ParamGeneralesComercialERP = ParamComercial
        da.CargarColeccionImpuestos(dsimpuesto, fecha, ColVigencia)
    End Sub



    Private pPeriodos As Collection
    Public Property Periodos As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Periodos

        Get
            Return pPeriodos
        End Get
        Set(x As Collection)
            pPeriodos = x
        End Set
    End Property

    ''' <summary>
    ''' Follows the same sequence as LeerMonedas: LoadPeriodos, one empty elvavelPeriodos per row,
    ''' then CargarColeccionPeriodos on the same DataSet.
    ''' </summary>
    Public Sub LeerPeriodos(ParamComercial As elvavelComercial)
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsperiodo As DataSet

        da.ParamGeneralesComercialERP = ParamComercial


        'Leer los periodos y los carga en el colectivo
        da.LoadPeriodos()
        dsperiodo = da.ReturnDS
        ParamComercial.Periodos = New Collection
        For MLoop = 1 To dsperiodo.Tables(0).Rows.Count
            Dim busq As New elvavelPeriodos
            ParamComercial.Periodos.Add(busq)

        Next
        da.ParamGeneralesComercialERP = ParamComercial
        da.CargarColeccionPeriodos(dsperiodo)
    End Sub

    Private pPagos As Collection
    Public Property Pagos As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Pagos


        Get
            Return pPagos
        End Get
        Set(x As Collection)
            pPagos = x
        End Set
    End Property
    ''' <summary>
    ''' Asks LoadPagos for the "VENTAS" set and overwrites ParamComercial.Pagos with it.
    ''' </summary>
    Public Sub LeerCondpagoVentas(ParamComercial As elvavelComercial)
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dspagos As DataSet

        da.ParamGeneralesComercialERP = ParamComercial


        'Leer Las condiciones de pago y las carga en el colectivo 
        da.LoadPagos("VENTAS")
        dspagos = da.ReturnDS
        ParamComercial.Pagos = New Collection
        For MLoop = 1 To dspagos.Tables(0).Rows.Count
            Dim busq As New elvavelCondpagoventas
            ParamComercial.Pagos.Add(busq)

        Next
        da.ParamGeneralesComercialERP = ParamComercial
        da.CargarColeccionPagos(dspagos)
    End Sub
    ''' <summary>
    ''' Uses the same steps as LeerCondpagoVentas, except that LoadPagos gets "COMPRAS" as its
    ''' selector.
    ''' </summary>
    Public Sub LeerCondpagoCompras(ParamComercial As elvavelComercial)
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dspagos As DataSet

        da.ParamGeneralesComercialERP = ParamComercial


        'Leer Las condiciones de pago y las carga en el colectivo 
        da.LoadPagos("COMPRAS")
        dspagos = da.ReturnDS
        ' Sales and purchase terms share Pagos, so it holds whichever of LeerCondpagoVentas or
        ' LeerCondpagoCompras ran last. Both use elvavelCondpagoventas items.
        ParamComercial.Pagos = New Collection
        For MLoop = 1 To dspagos.Tables(0).Rows.Count
            Dim busq As New elvavelCondpagoventas
            ParamComercial.Pagos.Add(busq)

        Next
        da.ParamGeneralesComercialERP = ParamComercial
        da.CargarColeccionPagos(dspagos)
    End Sub
    ''' <summary>
    ''' Returns only the status. Mierror is passed to LoadParametrosComercial but appears in neither
    ''' message, so the DA's error text never reaches the user here.
    ''' </summary>
    Public Function LeerParametrosComercial(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer los parámetros de comercial
        Select Case da.LoadParametrosComercial(Mierror)
            Case ReturnErr
                'Ocurrió un error al acceder a la tabla de parámetros
                MsgBox("Error al obtener los datos del funcionario", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existen parámetros de comercial
                MsgBox("No existen parametros de comercial.", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk
        End Select
    End Function

    ''' <summary>
    ''' Mirrors LeerParametrosComercial, using LoadParametrosContab and contabilidad wording in its
    ''' messages.
    ''' </summary>
    Public Function LeerParametrosContab(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer los parámetros de contabilidad
        Select Case da.LoadParametrosContab(Mierror)
            Case ReturnErr
                'Ocurrió un error al acceder a la tabla de parámetros
                MsgBox("Error al obtener los datos de contabilidad", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existen parámetros de contabilidad
                MsgBox("No existen parametros de  contabilidad.", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk
        End Select
    End Function

    ''' <summary>
    ''' Forwards Moneda and fecha unchanged to LoadParidadDia. An empty result, meaning no rate for
    ''' that currency and date, returns ReturnVac after an Information message.
    ''' </summary>
    Public Function LeerParidadDia(ParamGenerales As elvavelComercial, Moneda As String, fecha As Date) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim MiError As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer la paridad del día
        Select Case da.LoadParidadDia(Moneda, fecha, MiError)
            Case ReturnErr
                'Ocurrió un error al acceder a la paridad
                MsgBox("Error al obtener paridad del dia", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existe paridad del día
                MsgBox("No existe paridad del dia.", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk

        End Select
    End Function

    ''' <summary>
    ''' Rebuilds ParamComercial.CollVigencia with one empty elvavelVigenciaImpuestos per row, then
    ''' calls CargarColeccionVigenciaImpuestos2. The sError it passes is not read afterwards.
    ''' </summary>
    Public Sub LeerVigenciaImpuestos(ParamComercial As elvavelComercial)
        Dim sError As String
        Dim monedaCodigo As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsimpuesto As DataSet

        da.ParamGeneralesComercialERP = ParamComercial


        'Leer los Impuestos y carga el colectivo
        da.LoadVigenciaImpuestos()
        dsimpuesto = da.ReturnDS
        ParamComercial.CollVigencia = New Collection
        For MLoop = 1 To dsimpuesto.Tables(0).Rows.Count
            Dim Busq As New elvavelVigenciaImpuestos
            ParamComercial.CollVigencia.Add(Busq)

        Next
        da.ParamGeneralesComercialERP = ParamComercial
        da.CargarColeccionVigenciaImpuestos2(dsimpuesto, sError)
    End Sub

    ''' <summary>
    ''' This is the only method in the class that writes parameters back through the DA. Both
    ''' failure codes show the same text and differ only in the icon; on ReturnVac that text still
    ''' says the write failed.
    ''' </summary>
    Public Function Write_ParametrosComercial(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim sError As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Grabar los registros ImpFiscal
        Select Case da.Write_ParametrosComercial(sError)
            Case ReturnErr
                'Ocurrió un error al grabar los parámetros de comercial
                MsgBox("Error al grabar los registros de la impresora Fiscal.", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr

            Case ReturnVac
                MsgBox("Error al grabar los registros de la impresora Fiscal.", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk
        End Select
    End Function

    Private pBancos As Collection
    Public Property Bancos As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Bancos

        Get
            Return pBancos
        End Get
        Set(x As Collection)
            pBancos = x
        End Set
    End Property
    ''' <summary>
    ''' Uses the shared pattern with generic elvavelClassGeneral placeholders, as do LeerBODEGAS,
    ''' LeerUbicaciones, LeerViaPagosTC, LeerCodigosTC and LeerVendedores. None of them check a load
    ''' status.
    ''' </summary>
    Public Sub LeerBANCOS(paramComercial As elvavelComercial)
        Dim DABancos As elvavelDA_ParamGeneralesComercial
        Dim dsBancos As DataSet

        Dim MLoop As Int32

        DABancos = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        DABancos.ParamGeneralesComercialERP = paramComercial
        DABancos.Loadbancos()
        dsBancos = DABancos.ReturnDS
        paramComercial.Bancos = New Collection
        ' MLoop is declared explicitly as Int32 here, while the earlier loaders rely on the
        ' implicit loop-variable declaration; the iteration is the same.
        For MLoop = 1 To dsBancos.Tables(0).Rows.Count
            Dim fb As New elvavelClassGeneral
            paramComercial.Bancos.Add(fb)
        Next
        DABancos.ParamGeneralesComercialERP = paramComercial
        DABancos.CargarColeccionBancos(dsBancos)


    End Sub
    Private pBodegas As Collection
    Public Property Bodegas As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Bodegas

        Get
            Return pBodegas
        End Get
        Set(x As Collection)
            pBodegas = x
        End Set
    End Property
    Public Sub LeerBODEGAS(paramComercial As elvavelComercial)
        Dim DABodegas As elvavelDA_ParamGeneralesComercial
        Dim dsBodegas As DataSet

        Dim MLoop As Int32

        DABodegas = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        DABodegas.ParamGeneralesComercialERP = paramComercial
        DABodegas.Loadbodegas()
        dsBodegas = DABodegas.ReturnDS
        paramComercial.Bodegas = New Collection
        For MLoop = 1 To dsBodegas.Tables(0).Rows.Count
            Dim fb As New elvavelClassGeneral
            paramComercial.Bodegas.Add(fb)
        Next
        DABodegas.ParamGeneralesComercialERP = paramComercial
        DABodegas.CargarColeccionBodegas(dsBodegas)


    End Sub

    Private pUbicaciones As Collection
    Public Property Ubicaciones As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Ubicaciones

        Get
            Return pUbicaciones
        End Get
        Set(x As Collection)
            pUbicaciones = x
        End Set
    End Property
    ''' <summary>
    ''' bodega goes straight to LoadUbicaciones. Because each call replaces Ubicaciones, the
    ''' collection only ever holds the result of the most recent bodega requested.
    ''' </summary>
    Public Sub LeerUbicaciones(paramComercial As elvavelComercial, bodega As String)
        Dim DAUbicaciones As elvavelDA_ParamGeneralesComercial
        Dim dsUbicaciones As DataSet

        Dim MLoop As Int32

        DAUbicaciones = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        DAUbicaciones.ParamGeneralesComercialERP = paramComercial
        DAUbicaciones.LoadUbicaciones(bodega)
        dsUbicaciones = DAUbicaciones.ReturnDS
        paramComercial.Ubicaciones = New Collection
        For MLoop = 1 To dsUbicaciones.Tables(0).Rows.Count
            Dim fb As New elvavelClassGeneral
            paramComercial.Ubicaciones.Add(fb)
        Next
        DAUbicaciones.ParamGeneralesComercialERP = paramComercial
        DAUbicaciones.CargarColeccionUbicaciones(dsUbicaciones)


    End Sub

    Private pViaPagoTC As Collection
    Public Property ViaPagoTC As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ViaPagoTC

        Get
            Return pViaPagoTC
        End Get
        Set(x As Collection)
            pViaPagoTC = x
        End Set
    End Property
    ''' <summary>
    ''' Fills ViaPagoTC through LoadViapagoTC and CargarColeccionViaPagoTC, using the same
    ''' placeholder-per-row sequence.
    ''' </summary>
    Public Sub LeerViaPagosTC(paramComercial As elvavelComercial)
        Dim DAViaPagoTC As elvavelDA_ParamGeneralesComercial
        Dim dsViaPagoTC As DataSet

        Dim MLoop As Int32

        DAViaPagoTC = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        DAViaPagoTC.ParamGeneralesComercialERP = paramComercial
        DAViaPagoTC.LoadViapagoTC()
        dsViaPagoTC = DAViaPagoTC.ReturnDS
        paramComercial.ViaPagoTC = New Collection
        For MLoop = 1 To dsViaPagoTC.Tables(0).Rows.Count
            Dim fb As New elvavelClassGeneral
            paramComercial.ViaPagoTC.Add(fb)
        Next
        DAViaPagoTC.ParamGeneralesComercialERP = paramComercial
        DAViaPagoTC.CargarColeccionViaPagoTC(dsViaPagoTC)


    End Sub

    Private pCodigosTC As Collection
    Public Property CodigosTC As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.CodigosTC
        Get
            Return pCodigosTC
        End Get
        Set(x As Collection)
            pCodigosTC = x
        End Set
    End Property
    ''' <summary>
    ''' Fills CodigosTC through LoadCodigoTC and CargarColeccionCodigosTC, using the same
    ''' placeholder-per-row sequence.
    ''' </summary>
    Public Sub LeerCodigosTC(paramComercial As elvavelComercial)
        Dim DACodigosTC As elvavelDA_ParamGeneralesComercial
        Dim dsCodigosTC As DataSet

        Dim MLoop As Int32

        DACodigosTC = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        DACodigosTC.ParamGeneralesComercialERP = paramComercial
        DACodigosTC.LoadCodigoTC()
        dsCodigosTC = DACodigosTC.ReturnDS
        paramComercial.CodigosTC = New Collection
        For MLoop = 1 To dsCodigosTC.Tables(0).Rows.Count
            Dim fb As New elvavelClassGeneral
            paramComercial.CodigosTC.Add(fb)
        Next
        DACodigosTC.ParamGeneralesComercialERP = paramComercial
        DACodigosTC.CargarColeccionCodigosTC(dsCodigosTC)


    End Sub


    Private pListasDePrecios As Collection
    Public Property ListasDePrecios As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ListasDePrecios

        Get
            Return pListasDePrecios
        End Get
        Set(x As Collection)
            pListasDePrecios = x
        End Set
    End Property

    ''' <summary>
    ''' caja is optional and defaults to an empty string, which is forwarded unchanged to
    ''' LoadListasDePrecios. Placeholders are ElvavelListasDePrecios items rather than
    ''' elvavelClassGeneral.
    ''' </summary>
    Public Sub LeerListasDePrecios(paramComercial As elvavelComercial, Optional ByVal caja As String = "")
        Dim daLis As elvavelDA_ParamGeneralesComercial
        Dim dsLis As DataSet

        Dim MLoop As Int32

        daLis = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        daLis.ParamGeneralesComercialERP = paramComercial
        daLis.LoadListasDePrecios(caja)
        dsLis = daLis.ReturnDS
        paramComercial.ListasDePrecios = New Collection
        For MLoop = 1 To dsLis.Tables(0).Rows.Count
            Dim lis As New ElvavelListasDePrecios
            paramComercial.ListasDePrecios.Add(lis)
        Next
        daLis.ParamGeneralesComercialERP = paramComercial
        daLis.CargarColeccionListasDePrecios(dsLis)
    End Sub

    Private pDecimalesCantidad As Int32
    Public Property DecimalesCantidad As Int32 Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DecimalesCantidad

        Get
            Return pDecimalesCantidad
        End Get
        Set(x As Int32)
            ' Uses the same type code 3 as SysAjustemax.
            FunGeneral.Text2Vb(x, 3, varValue)
            pDecimalesCantidad = varValue
        End Set
    End Property


    Private pParamXBodega As Boolean
    Public Property ParamXBodega As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ParamXBodega

        Get
            Return pParamXBodega
        End Get
        Set(x As Boolean)
            pParamXBodega = x
        End Set
    End Property
    Private pFechaDoctoCP As Boolean
    Public Property FechaDoctoCP As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.FechaDoctoCP

        Get
            Return pFechaDoctoCP
        End Get
        Set(x As Boolean)
            pFechaDoctoCP = x
        End Set
    End Property


    Private pStockXLinea As Boolean
    Public Property StockXLinea As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.StockXLinea

        Get
            Return pStockXLinea
        End Get
        Set(x As Boolean)
            pStockXLinea = x
        End Set
    End Property

    ''' <summary>
    ''' The array has 21 slots, indexes 0 to 20, but the property reads and writes only the last
    ''' slot.
    ''' </summary>
    Private ptab_Impuestos(20) As String
    Public Property Tab_impuestos As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Tab_impuestos
        Get
            Return ptab_Impuestos(20)
        End Get
        Set(ByVal value As String)
            ptab_Impuestos(20) = value
        End Set
    End Property

    Private pImpFiscalHorasJornada As Int64
    Public Property ImpFiscalHorasJornada As Int64 Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalHorasJornada
        Get
            Return pImpFiscalHorasJornada
        End Get
        Set(x As Int64)
            ' Type code 20 is used for this Int64 value, and the result is read back from
            ' varValue.
            FunGeneral.Text2Vb(x, 20, varValue)
            pImpFiscalHorasJornada = varValue
        End Set
    End Property

    Private pImpFiscalTextoColilla1 As String
    Public Property ImpFiscalTextoColilla1 As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalTextoColilla1
        Get
            Return pImpFiscalTextoColilla1
        End Get
        Set(x As String)
            ' String code 8 with 42 as the fourth argument; all three ImpFiscalTextoColilla
            ' setters use this same pair.
            FunGeneral.Text2Vb(x, 8, varValue, 42)
            pImpFiscalTextoColilla1 = varValue
        End Set
    End Property

    Private pImpFiscalTextoColilla2 As String
    Public Property ImpFiscalTextoColilla2 As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalTextoColilla2
        Get
            Return pImpFiscalTextoColilla2
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue, 42)
            pImpFiscalTextoColilla2 = varValue
        End Set
    End Property

    Private pImpFiscalTextoColilla3 As String
    Public Property ImpFiscalTextoColilla3 As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ImpFiscalTextoColilla3
        Get
            Return pImpFiscalTextoColilla3
        End Get
        Set(x As String)
            FunGeneral.Text2Vb(x, 8, varValue, 42)
            pImpFiscalTextoColilla3 = varValue
        End Set
    End Property

    Private pParidadDia As Double
    Public Property ParidadDia As Double Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ParidadDia
        Get
            Return pParidadDia
        End Get
        Set(x As Double)
            ' Type code 5 is the same code ConfigTipoDato returns for "Numérico".
            FunGeneral.Text2Vb(x, 5, varValue)
            pParidadDia = varValue
        End Set
    End Property


    Private pCollVigencia As Collection
    Public Property CollVigencia As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.CollVigencia

        Get
            Return pCollVigencia
        End Get
        Set(x As Collection)
            pCollVigencia = x
        End Set
    End Property
    ''' <summary>
    ''' These three codes are the vocabulary that every status-returning method here compares
    ''' against and returns, so callers must test against the same characters.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"

    ''' <summary>
    ''' Public field written only by VerificarDoctoPendiente. It keeps its previous value whenever
    ''' that method returns ReturnErr.
    ''' </summary>
    Public pVerifOK As Boolean
    ''' <summary>
    ''' Replaced by LeerStocks only when LoadStockPA returns neither ReturnErr nor ReturnVac. After
    ''' an empty or failed lookup the previous table stays in place.
    ''' </summary>
    Private pDtGrStocks As DataTable
    Public Property DtGrStocks As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrStocks
        Get
            Return pDtGrStocks
        End Get
        Set(x As DataTable)
            pDtGrStocks = x
        End Set
    End Property

    Private pDtGrAlternativos As DataTable
    Public Property DtGrAlternativos As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrAlternativos
        Get
            Return pDtGrAlternativos
        End Get
        Set(x As DataTable)
            pDtGrAlternativos = x
        End Set
    End Property

    Private pDtGrSeries As DataTable
    Public Property DtGrSeries As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrSeries
        Get
            Return pDtGrSeries
        End Get
        Set(x As DataTable)
            pDtGrSeries = x
        End Set
    End Property
    Private pSeries As Collection
    Public Property Series As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Series

        Get
            Return pSeries
        End Get
        Set(x As Collection)
            pSeries = x
        End Set
    End Property

    Private pLotes As Collection
    Public Property Lotes As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Lotes

        Get
            Return pLotes
        End Get
        Set(x As Collection)
            pLotes = x
        End Set
    End Property

    ''' <summary>
    ''' Set by LeerLotes from table 0 of the DA result, on the same success-only rule as DtGrStocks.
    ''' </summary>
    Private pDtGrLotes As DataTable
    Public Property DtGrLotes As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrLotes
        Get
            Return pDtGrLotes
        End Get
        Set(x As DataTable)
            pDtGrLotes = x
        End Set
    End Property

    ''' <summary>
    ''' Shared by LeerDocumentos and LeerDocumentosPendientes, so it holds the table from whichever
    ''' of the two last succeeded.
    ''' </summary>
    Private pDtGrDoctos As DataTable
    Public Property DtGrDoctos As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrDoctos
        Get
            Return pDtGrDoctos
        End Get
        Set(x As DataTable)
            pDtGrDoctos = x
        End Set
    End Property

    ' 6/10/2016
    Private pDtGrSerieLotes As DataTable
    Public Property DtGrSerieLotes As DataTable Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DtGrSerieLotes
        Get
            Return pDtGrSerieLotes
        End Get
        Set(x As DataTable)
            pDtGrSerieLotes = x
        End Set
    End Property
    Private pSerieLotes As Collection
    Public Property SerieLotes As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.SerieLotes
        Get
            Return pSerieLotes
        End Get
        Set(x As Collection)
            pSerieLotes = x
        End Set
    End Property
    ' 7/10/2016
    Private pTabcod As Collection
    ''' <summary>
    ''' Filled by LeerTabCod. ValidarTipoDatoAnalisis also reads it, by key and from this instance.
    ''' </summary>
    Public Property Tabcod As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Tabcod
        Get
            Return pTabcod
        End Get
        Set(x As Collection)
            pTabcod = x
        End Set
    End Property
    Private pTabcodContab As Collection
    Public Property TabcodContab As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.TabcodContab
        Get
            Return pTabcodContab
        End Get
        Set(x As Collection)
            pTabcodContab = x
        End Set
    End Property


    ''' <summary>
    ''' Created with each instance. Every setter that calls Text2Vb, and ValidarTipoDatoAnalisis,
    ''' goes through this object.
    ''' </summary>
    Public FunGeneral As New ElvavelGeneral

    Public Stock As ElvavelStock
    ''' <summary>
    ''' A single scratch slot shared by every Text2Vb call on the instance. Its content is only
    ''' meaningful right after the call that wrote it, which is why each setter reads it on the very
    ''' next line.
    ''' </summary>
    Private varValue As Object    ' Valor retornado por Text2Vb.
    Public fechaServidor As DateTime

    ''' <summary>
    ''' This backing field is public, so code that writes pFechaApertura directly bypasses the
    ''' FechaApertura property.
    ''' </summary>
    Public pFechaApertura As Date
    Public Property FechaApertura() As Date Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.FechaApertura
        Get
            Return pFechaApertura
        End Get
        Set(x As Date)
            pFechaApertura = x
        End Set
    End Property

    Private pModoCtacte As String
    Public Property ModoCtaCte() As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.ModoCtaCte
        Get
            Return pModoCtacte
        End Get
        Set(x As String)
            pModoCtacte = x
        End Set
    End Property

    Private pAuxCliente As Long

    Public Property AuxCliente() As Long Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.AuxCliente
        Get
            Return pAuxCliente
        End Get
        Set(x As Long)
            pAuxCliente = x
        End Set
    End Property

    ' 27/5/2018
    Private pColCentroCosto As Collection

    '------------------------------- Permiso para mantener condiciones de pago 15/8/2018
    Private pCondPagoCliBloqueado As Boolean
    Public Property CondPagoCliBloqueado() As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.CondPagoCliBloqueado
        Get
            Return pCondPagoCliBloqueado
        End Get
        Set(x As Boolean)
            pCondPagoCliBloqueado = x
        End Set
    End Property

    Private pTasaInteresCompuesto As Double
    Public Property TasaInteresCompuesto() As Double Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.TasaInteresCompuesto
        Get
            Return pTasaInteresCompuesto
        End Get
        Set(x As Double)
            pTasaInteresCompuesto = x
        End Set
    End Property
    'Agregadas Vend Pend y Prec Prec 18/11/21
    Private pVendedores As Collection
    Public Property Vendedores() As Collection Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.Vendedores
        Get
            Return pVendedores
        End Get
        Set(x As Collection)
            pVendedores = x
        End Set
    End Property
    Private pPrecioPrecedente As Boolean
    Public Property PrecioPrecedente() As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.PrecioPrecedente
        Get
            Return pPrecioPrecedente
        End Get
        Set(x As Boolean)
            pPrecioPrecedente = x
        End Set
    End Property
    '-------------------------------
    Public Function LeerStocks _
(paramComercial As elvavelComercial, _
producto As String, _
descripcion As String, _
bodega As String, _
ctacte As String, _
Ubicacion As String, _
Lote As String, _
fecha As Date, _
ListaPrecio As String, _
IdLisPrecio As Long, _
BSlote As Boolean, _
BSAlternativo As Boolean, _
BUnidadF As Boolean, _
BUbicacion As Boolean, _
bstockP As Boolean, _
bstockmi As Boolean, _
BstockMa As Boolean, _
 NombreApp As String, _
ProductoAlt As String, _
SinStock As Boolean) As Char
        ' 3/9/2018 Argregá sin stock



        Dim da As New elvavelDA_ParamGeneralesComercial
        ' Forwards every filter and flag to LoadStockPA. NombreApp is used only as the title of
        ' the message boxes.
        Dim daStock As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        'obtenre el stock de acuerdo al id del producto

        Select Case da.LoadStockPA _
 (producto, descripcion, bodega, ctacte, Ubicacion, Lote, fecha, _
 ListaPrecio, IdLisPrecio, BSlote, BSAlternativo, BUnidadF, BUbicacion, bstockP, bstockmi, BstockMa, ProductoAlt, SinStock)

            ' The Select has no Case Else. Only ReturnErr and ReturnVac return early, and any
            ' other code falls through to read the DataSet.
            Case ReturnErr
                'Error al obtener el stock
                MsgBox("Error al obtener los datos del producto", MsgBoxStyle.Critical, NombreApp)
                Return ReturnErr
            Case ReturnVac
                'No existe stock del producto
                MsgBox("No existen datos del producto", MsgBoxStyle.Information, NombreApp)
                Return ReturnVac

        End Select


        'Load DataBD
        daStock = da.ReturnDS
        ' Table 0 is stored on this instance, not on paramComercial. If LoadStockPA returns "1",
        ' pDtGrStocks becomes that table and the method returns "1".
        pDtGrStocks = daStock.Tables(0)
        Return ReturnOk


    End Function
    Public Function LeerStocksProducto _
(paramComercial As elvavelComercial, _
producto As String, _
serie As String, _
Lote As String, _
fechavcto As Date, _
bodega As String, _
Ubicacion As String, _
TipoDocto As String, _
 Correlativo As Long, _
fecha As Date, _
ParamBodega As Boolean, _
fechaapertura As Date, _
advStockMinimo As Boolean, _
CurtipodoctoBodega As Boolean) As Char

        ' 28/2/2018


        'Se le pasa el parametro numérico de un único Producto
        '  Recoger los datos para cargar la Consulta

        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daStock As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        'obtenre el stock de acuerdo al id del producto
        Stock = New ElvavelStock
        Select Case da.LoadStockproducto(Stock, producto, serie, Lote, fechavcto, bodega, Ubicacion, TipoDocto, Correlativo, fecha, ParamBodega, fechaapertura, advStockMinimo, CurtipodoctoBodega)

            Case ReturnErr
                'Error al obtener el stock
                MsgBox("Error al obtener los datos del producto", MsgBoxStyle.Critical, "Consulta de Stock")
                Return ReturnErr
            ' Only ReturnErr is treated as a failure. An empty result also returns ReturnOk
            ' without a message, so callers have to inspect Stock to tell the two cases apart.
            Case Else
                Return ReturnOk

        End Select


    End Function
    Public Function LeerSeries _
(paramComercial As elvavelComercial, _
producto As String, _
descripcion As String, _
bodega As String) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daSeries As DataSet

        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial

        ' Only producto and descripcion are forwarded to LoadSeries.
        Select Case da.LoadSeries _
             (producto, descripcion)


            Case ReturnErr
                'Error al obtener las series
                MsgBox("Error al obtener los datos de serie", MsgBoxStyle.Critical, "Consulta de Stock")
                Return ReturnErr
            Case ReturnVac
                'No existen series
                MsgBox("No existen datos de serie ", MsgBoxStyle.Information, "Consulta de Stock")
                Return ReturnVac

        End Select

        'Load DataBD
        daSeries = da.ReturnDS
        ' On success the series table goes into pDtGrSeries; otherwise the earlier table is kept.
        pDtGrSeries = daSeries.Tables(0)
        Return ReturnOk


    End Function
    Public Function LeerLotes _
(paramComercial As elvavelComercial, _
producto As String, _
descripcion As String, _
bodega As String) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daLote As DataSet

        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial

        ' Forwards only producto and descripcion, following the same flow as LeerSeries.
        Select Case da.LoadLotes _
             (producto, descripcion)


            Case ReturnErr
                'Error al obtener los lotes
                MsgBox("Error al obtener los datos de lotes", MsgBoxStyle.Critical, "Consulta de Lotes")
                Return ReturnErr
            Case ReturnVac
                'No existen lotes
                MsgBox("No existen datos de lotes ", MsgBoxStyle.Information, "Consulta de Lotes")
                Return ReturnVac

        End Select

        'Load DataBD
        daLote = da.ReturnDS
        pDtGrLotes = daLote.Tables(0)
        Return ReturnOk

    End Function
    ' 6/10/2016
    Public Function LeerSerieLotes _
(Tipo As String, _
paramComercial As elvavelComercial, _
producto As String, _
bodega As String, _
Ubicacion As String, _
Tipodocto As String, _
correlativo As Long, _
Factor As Integer, _
Lote As String) As Char

        ' Tipo chooses between series and lots for the DA and is also spliced into the message
        ' text and title. For example, Tipo "Lote" produces the title "Consulta de Lote".
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daSerieLote As DataSet

        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial

        ' FechaApertura here is this instance's property, not paramComercial's. LeerFechaApertura
        ' should therefore have run on this same instance first.
        Select Case da.LoadSerieLotes _
             (Tipo, producto, bodega, Ubicacion, Tipodocto, correlativo, Factor, FechaApertura, Lote)


            Case ReturnErr
                'Error al obtener las series o lotes
                MsgBox("Error al obtener los datos de " & Tipo, MsgBoxStyle.Critical, "Consulta de " & Tipo)
                Return ReturnErr
            Case ReturnVac
                'No existen series o lotes
                MsgBox("No existen datos de " & Tipo, MsgBoxStyle.Information, "Consulta de " & Tipo)
                Return ReturnVac

        End Select

        'Load DataBD
        daSerieLote = da.ReturnDS
        pDtGrSerieLotes = daSerieLote.Tables(0)
        Return ReturnOk

    End Function
    Public Function LeerAlternativos _
(paramComercial As elvavelComercial, _
producto As String, _
bodega As String) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daAlternativos As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial

        ' Only producto and bodega are forwarded. A successful result replaces pDtGrAlternativos.
        Select Case da.LoadAlternativos _
             (producto, bodega)


            Case ReturnErr
                'Error al obtener los productos alternativos
                MsgBox("Error al obtener los datos de productos alternativos", MsgBoxStyle.Critical, "Consulta de productos alternativos")
                Return ReturnErr
            Case ReturnVac
                'No existen productos alternativos
                MsgBox("No existen productos alternativos para el producto seleccionado", MsgBoxStyle.Information, "Consulta de productos alternativos")
                Return ReturnVac

        End Select

        'Load DataBD
        daAlternativos = da.ReturnDS
        pDtGrAlternativos = daAlternativos.Tables(0)
        Return ReturnOk


    End Function
    Public Sub SaveRegistryStock(SBodega As String, SDisponible As String, sMostrarMinimo As String, SMostrarMaximo As String)

        ' SaveSetting stores these values in the per-user Visual Basic settings area, under
        ' section "ConsultaStock". The key names begin with a space, so any GetSetting that reads
        ' them back must use the identical spaced names.
        SaveSetting("Raltaren\" & Trim("IngDoctoPos"), "ConsultaStock", " Cfg.StockporBodega", SBodega)
        SaveSetting("Raltaren\" & Trim("IngDoctoPos"), "ConsultaStock", " Cfg.MostrarDisponible", SDisponible)
        SaveSetting("Raltaren\" & Trim("IngDoctoPos"), "ConsultaStock", " Cfg.MostrarSMinimo", sMostrarMinimo)
        SaveSetting("Raltaren\" & Trim("IngDoctoPos"), "ConsultaStock", " Cfg.MostrarSMaximo", SMostrarMaximo)

    End Sub
    Public Function LeerDocumentos _
(usuario As String, _
 paramComercial As elvavelComercial, _
tipodocto As String, _
 fechaIni As Date, _
 fechafin As Date, _
 NumeroIni As String, _
 NumeroFin As String, _
 caja As String, _
 tipodoctos As String, _
 IdApertura As Long, _
 Lp As Long, _
 LeerDotrasC As Boolean) As Char

        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daDocumentos As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial

        ' Forwards the date range, number range, caja, document-type list, IdApertura, Lp and
        ' LeerDotrasC unchanged. The result table goes into the shared pDtGrDoctos.
        Select Case da.LoadDocumentos _
             (usuario, tipodocto, fechaIni, fechafin, NumeroIni, NumeroFin, caja, tipodoctos, IdApertura, Lp, LeerDotrasC)


            Case ReturnErr
                'Error al obtener los documentos
                MsgBox("Error al obtener los documentos", MsgBoxStyle.Critical, "Consulta de Documentos")
                Return ReturnErr
            Case ReturnVac
                'No existen documentos
                MsgBox("No existen datos del documento", MsgBoxStyle.Information, "Consulta de Documentos")
                Return ReturnVac

        End Select

        'Load DataBD
        daDocumentos = da.ReturnDS
        pDtGrDoctos = daDocumentos.Tables(0)
        Return ReturnOk


    End Function
    ''' <summary>
    ''' Fills pDtGrDoctos from LoadDocumentosPendientes. Unlike LeerDocumentos, an empty result
    ''' returns ReturnVac silently, without a message.
    ''' </summary>
    Public Function LeerDocumentosPendientes _
(usuario As String, _
 paramComercial As elvavelComercial, _
tipodocto As String, _
 fechaIni As Date, _
 fechafin As Date, _
tCtaCte As String, _
 tNroIni As String, _
tNroFin As String) As Char

        ' 12/4/2018 Recupera los documentos pendientes
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim daDocumentos As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        ' The DA receives this instance's DSimple rather than paramComercial's. The two values
        ' only agree when both refer to the same object.
        da.DSimple = DSimple
        ' 20/5/2020
        Select Case da.LoadDocumentosPendientes _
(usuario, tipodocto, fechaIni, fechafin, tCtaCte, tNroIni, tNroFin)


            Case ReturnErr
                'Error al obtener los documentos
                MsgBox("Error al obtener los documentos", MsgBoxStyle.Critical, "Consulta de Documentos")
                Return ReturnErr
            Case ReturnVac
                'No existen documentos pendientes
                Return ReturnVac

        End Select

        'Load DataBD
        daDocumentos = da.ReturnDS
        pDtGrDoctos = daDocumentos.Tables(0)
        Return ReturnOk



    End Function
    Public Function VerificarDoctoPendiente _
    (usuario As String, _
     paramComercial As elvavelComercial, _
    tipodocto As String, _
     Correlativo As String) As Char


        '16/4/2019
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsDocumentos As DataSet
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        ' Copies DSimple in the same way as LeerDocumentosPendientes, before the verification
        ' query runs.
        da.DSimple = DSimple
        ' 20/5/2020
        Select Case da.VerificarDoctoPendiente _
    (usuario, tipodocto, Correlativo)


            ' There is no ReturnVac branch. Every non-error code copies the DA's VerifOK into
            ' pVerifOK and returns ReturnOk, so the actual answer is in pVerifOK, not in the
            ' return value.
            Case ReturnErr
                'Error al verificar el documento
                MsgBox("Error al obtener los documentos", MsgBoxStyle.Critical, "Consulta de Documentos")
                Return ReturnErr


        End Select

        pVerifOK = da.VerifOK
        Return ReturnOk

    End Function

    ''' <summary>
    ''' Works in two passes. First it builds one ElvavelTabcodD per table row, each with an empty
    ''' Valores collection, and has CargarColeccionTabDoc fill them. Then, for each entry, it loads
    ''' that entry's values and rebuilds its Valores. One query runs per entry, so n tables mean n+1
    ''' loads.
    ''' </summary>
    Public Sub LeerTabCod(paramComercial As elvavelComercial)
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim ds As DataSet
        Dim busq As ElvavelTabcodD
        Dim bus As ElvavelTabcodD
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        da.Loadtabcod()
        ds = da.ReturnDS
        paramComercial.Tabcod = New Collection
        Dim busv As elvavelClassGeneral
        For MLoop2 = 1 To ds.Tables(0).Rows.Count
            busq = New ElvavelTabcodD
            busq.Valores = New Collection
            paramComercial.Tabcod.Add(busq)
        Next
        da.ParamGeneralesComercialERP = paramComercial
        da.CargarColeccionTabDoc(ds)
        ' The second pass indexes Tabcod from 1 to Count, so it covers every entry
        ' CargarColeccionTabDoc left in the collection, not just the rows of the first query.
        For MLoop2 As Int32 = 1 To paramComercial.Tabcod.Count
            bus = paramComercial.Tabcod(MLoop2)
            ' The same DA is reused, so ReturnDS is overwritten on every iteration and must be
            ' read immediately after each LoadtabcodValues call.
            da.LoadtabcodValues(bus.Tabla)
            ds = da.ReturnDS
            ' These Collection items are typed as Object, so .valores, .Valores and .tipo are
            ' late-bound calls resolved case-insensitively at run time.
            paramComercial.Tabcod(MLoop2).valores = New Collection
            For MLoop3 As Int32 = 1 To ds.Tables(0).Rows.Count
                busv = New elvavelClassGeneral
                paramComercial.Tabcod(MLoop2).Valores.Add(busv)
            Next
            ' Tables with more than 100 values are marked "F" and the rest "C". For example, 150
            ' rows give "F", while exactly 100 rows give "C".
            paramComercial.Tabcod(MLoop2).tipo = IIf(ds.Tables(0).Rows.Count > 100, "F", "C")
            da.ParamGeneralesComercialERP = paramComercial
            ' MLoop2 tells CargarColeccionTabDocValues which 1-based Tabcod entry should receive
            ' these values.
            da.CargarColeccionTabDocValues(ds, MLoop2)
        Next
    End Sub
    ''' <summary>
    ''' Fills TabcodContab from the DA, then ensures that keys "C1" to "C20" and "V1" to "V20"
    ''' exist.
    ''' </summary>
    Public Sub LeerTabCodContab(paramComercial As elvavelComercial)
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim dsTabCodContab As DataSet

        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        da.LoadtabcodContab()
        dsTabCodContab = da.ReturnDS
        paramComercial.TabcodContab = New Collection
        Dim busq As ElvavelTabcodD

        For MLoop As Int32 = 1 To dsTabCodContab.Tables(0).Rows.Count
            busq = New ElvavelTabcodD
            busq.Valores = New Collection
            paramComercial.TabcodContab.Add(busq)
        Next
        da.ParamGeneralesComercialERP = paramComercial
        da.CargarColeccionTabDocContab(dsTabCodContab)
        ' Each missing "C" key gets a placeholder carrying its Secuencia and TipoDato "C". For
        ' example, if the fill produced keys "C1" to "C5", this loop adds "C6" to "C20", so
        ' lookups by any of these keys cannot fail afterwards.
        For MLoop As Int32 = 1 To 20
            If (Not paramComercial.TabcodContab.Contains("C" & MLoop)) Then
                busq = New ElvavelTabcodD
                busq.Secuencia = MLoop
                busq.TipoDato = "C"
                paramComercial.TabcodContab.Add(busq, "C" & MLoop)
            End If
        Next

        ' Does the same for the "V" keys. Keys that already exist are left untouched because
        ' Contains is checked first.
        For MLoop As Int32 = 1 To 20
            If (Not paramComercial.TabcodContab.Contains("V" & MLoop)) Then
                busq = New ElvavelTabcodD
                busq.Secuencia = MLoop
                busq.TipoDato = "V"
                paramComercial.TabcodContab.Add(busq, "V" & MLoop)
            End If
        Next

    End Sub
    Public Function LeerFechaServidor(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer la fecha del servidor
        Select Case da.LoadFechaServidor(fechaServidor)
            Case ReturnErr
                'Ocurrió un error al obtener la fecha del servidor
                MsgBox("Error al obtener fecha del servidor", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existe fecha del servidor
                MsgBox("No existe fecha del servidor", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk

        End Select
    End Function
    Public Function LeerFechaContab(ParamGenerales As elvavelComercial, ByRef fecha As Date) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer la fecha de contabilidad

        Select Case da.LoadFechaContab(fecha)
            Case ReturnErr
                'Ocurrió un error al acceder a la tabla 
                MsgBox("Error al obtener fecha de contabilidad", MsgBoxStyle.Critical, "Parametros de Comercial")
                ' On error the ByRef fecha is set to a fixed early sentinel date before returning.
                ' The literal reads the same in day-first and month-first cultures, so CDate gives
                ' one value regardless of locale.
                fecha = CDate("01/01/1900")
                Return ReturnErr
            ' An empty result is treated as success, and fecha is left as LoadFechaContab set it.
            Case Else
                Return ReturnOk

        End Select
    End Function
    Public Function LeerTipoDoctoUB(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer el tipo de documento de ubicaciones

        Select Case da.LoadDoctoUbicaciones(DoctoUbicaciones)
            Case ReturnErr
                'Ocurrió un error al acceder a la tabla 
                MsgBox("Error al obtener documento de ubicaciones", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case Else
                Return ReturnOk

        End Select
    End Function
    ' 20/8/2021
    Public Function LeerFechaApertura(ParamGenerales As elvavelComercial) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales

        'Leer fechaApertura
        Select Case da.LoadFechaApertura(FechaApertura)
            Case ReturnErr
                'Ocurrió un error al obtener la fecha de apertura
                MsgBox("Error al obtener fecha del servidor", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existe fecha de apertura
                MsgBox("No existe fecha del servidor", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk

        End Select
    End Function

    ''' <summary>
    ''' Returns the DA's string unchanged. There is no status code and no message, so errors cannot
    ''' be distinguished here.
    ''' </summary>
    Public Function LeerRazonSocial(ParamGenerales As elvavelComercial) As String
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim reg As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer la razón social de la empresa

        reg = da.LoadRazonSocialEmpresa
        LeerRazonSocial = reg
    End Function

    ''' <summary>
    ''' Passes the DA's Boolean straight through. EmpresaSap is ByRef and handed on to
    ''' LoadConexionSap.
    ''' </summary>
    Public Function LeerConexionSap(ParamGenerales As elvavelComercial, ByRef EmpresaSap As String) As Boolean
        Dim da As New elvavelDA_ParamGeneralesComercial

        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer la conexión SAP

        LeerConexionSap = da.LoadConexionSap(EmpresaSap)
    End Function
    ''' <summary>
    ''' ptipoctacte selects the account type. paux and pModocent are ByRef and go straight to
    ''' LoadContabAux, so the caller reads their results after a ReturnOk.
    ''' </summary>
    Public Function LeerContabAux(ParamGenerales As elvavelComercial, ptipoctacte As String, ByRef paux As Int32, ByRef pModocent As String) As Char
        Dim da As New elvavelDA_ParamGeneralesComercial
        Dim Mierror As String
        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer las auxiliares de contabildiad

        Select Case da.LoadContabAux(ptipoctacte, paux, pModocent)
            Case ReturnErr
                'Ocurrió un error al acceder a la tabla 
                MsgBox("Error al obtener secuencia de auxiliares de contabilidad", MsgBoxStyle.Critical, "Parametros de Comercial")
                Return ReturnErr
            Case ReturnVac
                'No existen auxiliares contables
                MsgBox("No existen auxiliares contables", MsgBoxStyle.Information, "Parametros de Comercial")
                Return ReturnVac
            Case Else
                Return ReturnOk


        End Select
    End Function
    ''' <summary>
    ''' Passes the result of LoadClisBloqueado straight through, with no message or status code.
    ''' </summary>
    Public Function LeerSiConsideraCLientesBloqueados(ParamGenerales As elvavelComercial) As Boolean
        Dim da As New elvavelDA_ParamGeneralesComercial

        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer si se consideran los clientes bloqueados

        LeerSiConsideraCLientesBloqueados = da.LoadClisBloqueado

    End Function
    ' 5/4/2019
    Public Function LeerSiTienePermisoReemision(ParamGenerales As elvavelComercial, Usuario As String, Nomseg As String) As Boolean
        ' Usuario and Nomseg go straight to LoadPermisoReemision, and its Boolean is returned
        ' unchanged.
        Dim da As New elvavelDA_ParamGeneralesComercial

        da.ParamGeneralesComercialERP = ParamGenerales


        'Leer el permiso de reemisión del usuario

        LeerSiTienePermisoReemision = da.LoadPermisoReemision(Usuario, Nomseg)

    End Function
    ''' <summary>
    ''' Vendedores is rebuilt with one elvavelClassGeneral per row before the fill call.
    ''' </summary>
    Public Sub LeerVendedores(paramComercial As elvavelComercial)
        Dim da As elvavelDA_ParamGeneralesComercial
        Dim ds As DataSet


        da = New elvavelDA_ParamGeneralesComercial
        'Le paso la conexión al Data Access Object
        da.ParamGeneralesComercialERP = paramComercial
        ' Same load, size, fill sequence as LeerBANCOS, ending in CargarColeccionVendedores.
        da.LoadVendedores()
        ds = da.ReturnDS
        paramComercial.Vendedores = New Collection
        For MLoop = 1 To ds.Tables(0).Rows.Count
            Dim bu As New elvavelClassGeneral
            paramComercial.Vendedores.Add(bu)
        Next
        da.ParamGeneralesComercialERP = paramComercial
        da.CargarColeccionVendedores(ds)


    End Sub

    ''' <summary>
    ''' Checks a value against the data type configured for analysis key Tipo in this instance's
    ''' Tabcod. It returns False, after a message naming the analysis titulo, when Text2Vb rejects
    ''' the value.
    ''' </summary>
    Public Function ValidarTipoDatoAnalisis(Tipo As String, value As String) As Boolean
        Dim MiTipo As Int32
        ' With no Tabcod loaded, every value is accepted.
        If IsNothing(Tabcod) Then Return True
        ' Collection.Item raises an error if Tipo is not a key in Tabcod, so a non-empty Tabcod
        ' must contain every analysis key that callers pass.
        MiTipo = ConfigTipoDato(Tabcod.Item(Tipo).tipodato)
        ' Strings are checked with 40 as the fourth argument and other types with -1. For example,
        ' "Numérico" maps to 5 and calls Text2Vb(value, 5, varValue, -1).
        If Not FunGeneral.Text2Vb(value, MiTipo, varValue, IIf(MiTipo = 8, 40, -1)) Then
            MsgBox("Valor Inválido en análisis " & Tabcod.Item(Tipo).titulo, MsgBoxStyle.Critical, "Análisis")
            Return False
        Else
            Return True
        End If


    End Function
    ''' <summary>
    ''' Converts a configured type name into a Text2Vb type code. Any name not matched, including an
    ''' empty one, falls back to 8, the same code as "String".
    ''' </summary>
    Private Function ConfigTipoDato(Tipo As String) As Int32
        Select Case Tipo
            Case "String"
                Return 8
            Case "Numérico"
                Return 5
            Case "Fecha/Hora"
                Return 0
            Case "Fecha"
                Return 7
            Case Else
                Return 8
        End Select
    End Function
    ''' <summary>
    ''' Written by LeerTipoDoctoUB on this instance.
    ''' </summary>
    Public DoctoUbicaciones As String
    Private pBDSap As String
    Public Property BDSap() As String Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.BDSap
        Get
            Return pBDSap
        End Get
        Set(x As String)
            pBDSap = x
        End Set
    End Property
    Private pEsSap As Boolean
    Public Property EsSap() As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.EsSap
        Get
            Return pEsSap
        End Get
        Set(x As Boolean)
            pEsSap = x
        End Set
    End Property

    ''' <summary>
    ''' The property is Boolean but its backing field is a String. The value round-trips through
    ''' implicit conversion as the text "True" or "False", and LeerDocumentosPendientes and
    ''' VerificarDoctoPendiente pass it to the DA.
    ''' </summary>
    Private pDSimple As String
    Public Property DSimple() As Boolean Implements elvavelParamGeneralesComercialCE.IParamGeneralComercial.DSimple
        Get
            Return pDSimple
        End Get
        Set(x As Boolean)
            pDSimple = x
        End Set
    End Property
End Class
