' Loads the commercial configuration for a point-of-sale session into one shared parameter object
' and derives display formats and exchange rates from it. InicializacionParametrosComercial pushes
' the GL connection, tenant and SAP settings into the elvavelComercial reader, then calls its
' Leer* methods in sequence and copies each result into the matching field here. Currencies are
' read first because the Setea_* methods and Get_Tasa search Monedas. Initialize_Imptos orders the
' tax types by their declared precedents into Tab_ImptosMatrix, while the Setea_* methods rewrite
' the shared decimal counts and format strings for whichever currency was set last. Option Strict
' Off allows late-bound calls such as nombre and Paridad on untyped collection items, and implicit
' string-to-date conversion.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Namespace elvavelBLPOSCore
    ''' <summary>
    ''' The members marked Implements expose FechaSql, FormatoFechaModifSql and the three decimal
    ''' counts through IParamGenerales; everything else is reached through public fields.
    ''' </summary>
    Public Class ElvavelParamGenerales : Implements brimeMex.brimeMex.IParamGenerales

        Private pFechaSql As String

        ''' <summary>
        ''' Holds SQL expression text rather than a date value; initialisation sets it to GetDate(),
        ''' the SQL Server current date and time.
        ''' </summary>
        Property FechaSql() As String Implements brimeMex.brimeMex.IParamGenerales.FechaSql
            Get
                Return pFechaSql
            End Get
            Set(ByVal Valor As String)
                pFechaSql = Valor
            End Set
        End Property

        Private pFormatoFechaModifSql As String

        ''' <summary>
        ''' Set during initialisation to a CONVERT with style 121, which renders FechaModif as
        ''' yyyy-mm-dd hh:mi:ss.mmm text.
        ''' </summary>
        Property FormatoFechaModifSql() As String Implements brimeMex.brimeMex.IParamGenerales.FormatoFechaModifSql
            Get
                Return pFormatoFechaModifSql
            End Get
            Set(ByVal Valor As String)
                pFormatoFechaModifSql = Valor
            End Set
        End Property

        'Nombre          Tipo              Descripción
        '-------------------------------------------------------------------
        'ConexionGL      SqlConnection     Conexión de General Ledger
        'Empresa         String            Nombre del Tenant
        'Essap           Boolean           Es sucursal Sap
        'Fecha           Date              Fecha del servidor
        'CALC            Object            Parámetros cálculo impositivo
        'Impuestos       Collection        Colección Tipos impuestos
        'Periodos         "
        'Monedas          "
        'CondVenta        "
        'CondCompra       "
        'Tarjetas         "
        'MonedaBase      String            Moneda Base
        'Bimoneda        String            Bimoneda
        'ParidadBimoneda Double            Paridad Bimoneda a Fecha actual
        'OrsanValidaCheque boolean         Si valida o no Bcos contra lista cheque GL
        '-------------------------------------------------------------------
        Public ConexionGL As SqlClient.SqlConnection
        ''' <summary>
        ''' Empresa, Essap, ConexionGL and EmpresaSap are copied into ParamComercial at the start of
        ''' initialisation, so callers assign them first.
        ''' </summary>
        Public Empresa As String
        Public Essap As Boolean

        ''' <summary>
        ''' Date used for the base and dual currency rate lookups during initialisation; it is read
        ''' there, never assigned.
        ''' </summary>
        Public fecha As Date

        Public CALC As DBCAlc

        Dim ReturnVac As Char = "0"
        Dim ReturnOk As Char = "1"
        Dim ReturnErr As Char = "2"

        ''' <summary>
        ''' Shared reader: each Leer* call receives this same instance and leaves its results in its
        ''' properties, which initialisation then copies into the fields here.
        ''' </summary>
        Public ParamComercial As New elvavelComercial
        Public Impuestos As New Collection
        Dim PTAB_IMPUESTOS() As Object
        Dim PTAB_IMPUESTOSTASA() As Object
        ''' <summary>
        ''' Built by Initialize_Imptos: row N is the Nth tax in precedence order, column 0 holds the
        ''' tax's position in Impuestos and further columns hold the order numbers of its
        ''' precedents.
        ''' </summary>
        Public Tab_ImptosMatrix As Object ' Collection
        Public Tab_ImptosLP As Object ' Collection

        Dim pSysAjustemax As Integer
        Public Periodos As New Collection
        Public Monedas As Collection
        Public CondPagoVentas As Collection
        Public CondPagoCompras As Collection
        Public BANCOS As Collection
        Public Tarjetas As Collection
        Public ViapagoTC As Collection ' Colección de vias de pago asociadas a cada tarjeta de crédito
        Public CodigosTC As Collection
        Public Tabcod As Collection
        Public TabcodContab As Collection
        Public Vendedores As Collection
        Public Bodegas As Collection
        Public MonedaBase As String
        Public Bimoneda As String
        Public ParidadBimoneda As Double
        Public DecimalesBim As Integer
        Public ParamXBodega As Boolean
        Public StockXLinea As Boolean
        Public FechaDoctoCP As Boolean
        Private ImpFiscalSWAutocorte As String
        Private ImpFiscalSWSubtotal As String
        Private OrsanValidaCheque As Boolean
        Private OrsanOrigen As String
        Private OrsanUsuario As String
        Private OrsanPassword As String
        Private OrsanSubcontrato As String
        Private ServerPort As String
        Private OrsanDireccionIP As String
        Public DecimalesCantidad As Integer
        Public swPrecioPrecedente As Boolean

        Private FormatDecCantidad As String
        Private pDecimalesMoneda As Integer
        Private pDecimalesPrecioMoneda As Integer
        Private pDecimalesMonedaBase As Integer

        ''' <summary>
        ''' Reflects whichever currency Setea_Moneda processed last, so its value changes with each
        ''' call.
        ''' </summary>
        Public Property DecimalesMoneda() As Integer Implements brimeMex.brimeMex.IParamGenerales.DecimalesMoneda
            Get
                Return pDecimalesMoneda
            End Get
            Set(ByVal Value As Integer)
                pDecimalesMoneda = Value
            End Set
        End Property

        Public Property DecimalesPrecioMoneda() As Integer Implements brimeMex.brimeMex.IParamGenerales.DecimalesPrecioMoneda
            Get
                Return pDecimalesPrecioMoneda
            End Get
            Set(ByVal Value As Integer)
                pDecimalesPrecioMoneda = Value
            End Set
        End Property

        Public UnidadDonacion As Integer

        Public FormatDecMoneda As String
        Public FormatDecPrecioMoneda As String
        Public DecimalesPago As Integer
        Public FormatDecPago As String
        Public Tab_impuestos(20) As String

        ' parametros utilizados en calculos de retenciones
        Public CollVigencia As New Collection
        Public ListasDePrecios As Collection

        Public Sysdate As Date
        Public TipoDoctoUbic As String

        Public fechaApertura As Date
        Public ModoCtaCte As String
        Public AuxCliente As Long
        Public CondPagoCliBloqueado As Boolean
        Public ClientesBloqueados As Boolean
        Public DecimalesPrecioMonedaBase As Integer
        Public FormatDecMonedaBase As String
        Public PermisoReemision As Boolean
        ''' <summary>
        ''' usuario and NomSeg are only read here, as arguments to the reprint permission check.
        ''' </summary>
        Public usuario As String
        Public NomSeg As String
        Public FechaContab As Date

        Public RazonSocial As String
        Public TasaInteresC As Double

        Public ConexionSap As Boolean
        Public EmpresaSap As String

        ''' <summary>
        ''' Returns True only when every step completes; a missing base or dual currency or a bad
        ''' tax precedence shows a message and exits with the default False, leaving the later
        ''' fields unloaded.
        ''' </summary>
        Public Function InicializacionParametrosComercial() As Boolean
            '--------------------------------------------------------------------------------------
            Dim SN As New elvavelComercial

            ' Assigned before any Leer call, since each of those calls receives ParamComercial
            ' itself.
            Me.ParamComercial.ConexionGL = Me.ConexionGL
            Me.ParamComercial.Empresa = Me.Empresa
            Me.ParamComercial.EsSap = Me.Essap
            Me.ParamComercial.BDSap = Me.EmpresaSap
            ' Monedas must be loaded before any Setea_* call, because each one looks up the
            ' currency in it.
            Me.ParamComercial.LeerMonedas(Me.ParamComercial)
            Me.Monedas = Me.ParamComercial.Monedas

            Me.ParamComercial.LeerBANCOS(Me.ParamComercial)
            Me.BANCOS = Me.ParamComercial.Bancos

            ' Tarjetas is only filled for SAP branches; otherwise it stays Nothing.
            If ParamComercial.EsSap Then
                Me.ParamComercial.LeerCodigosTC(Me.ParamComercial)
                Me.Tarjetas = Me.ParamComercial.CodigosTC
            End If

            Me.ParamComercial.LeerVendedores(Me.ParamComercial)
            Me.Vendedores = Me.ParamComercial.Vendedores

            Me.ParamComercial.LeerMonedaBase(Me.ParamComercial)
            Me.MonedaBase = Me.ParamComercial.MonedaBase

            ' The literal 1 passed to the ByRef Paridad discards the computed rate; the call is
            ' made for its side effects on the shared decimal counts and formats.
            Me.Setea_Moneda(Me.ParamComercial, Me.MonedaBase, Me.fecha, 1)
            ' Copied right away because any later Setea_Moneda call for another currency
            ' overwrites DecimalesMoneda and DecimalesPrecioMoneda.
            Me.DecimalesMonedaBase = Me.DecimalesMoneda
            Me.DecimalesPrecioMonedaBase = Me.DecimalesPrecioMoneda
            ' StrDup repeats "0" once per decimal, so 2 decimals give "#,##0.00" and 0 or fewer
            ' give "#,##0".
            Me.FormatDecMonedaBase = "#,##0" & IIf(Me.DecimalesMonedaBase <= 0, "", "." & StrDup(Me.DecimalesMonedaBase, "0"))


            Me.ParamComercial.LeerBimoneda(Me.ParamComercial)
            Me.Bimoneda = Me.ParamComercial.Bimoneda
            ' Repeats the base currency setup, this time checking the result.
            If Not Setea_Moneda(Me.ParamComercial, Me.MonedaBase, Me.fecha, 1) Then
                MsgBox("No existe Definición de Parámetros. Revise la siguiente configuración :" & Chr(13) & Chr(10) & "Moneda base del sistema (" & Me.MonedaBase & ") no definida o no existe en tabla de monedas", MsgBoxStyle.Exclamation)
                Exit Function
            End If
            ' ParidadBimoneda receives the dual currency rate by reference; an empty Bimoneda
            ' yields 1 without a lookup.
            If Not Setea_MonedaBIM(Me.ParamComercial, Me.Bimoneda, Me.fecha, Me.ParidadBimoneda) Then
                MsgBox("No existe Definición de Parámetros. Revise la siguiente configuración :" & Chr(13) & Chr(10) & "Bimoneda del sistema (" & Me.Bimoneda & ") no definida o no existe en tabla de monedas", MsgBoxStyle.Exclamation)
                Exit Function
            End If

            Me.ParamComercial.LeerFechaApertura(Me.ParamComercial)
            Me.fechaApertura = ParamComercial.FechaApertura
            Me.RazonSocial = Me.ParamComercial.LeerRazonSocial(Me.ParamComercial)

            Me.ParamComercial.LeerVigenciaImpuestos(Me.ParamComercial)
            Me.CollVigencia = Me.ParamComercial.CollVigencia

            ' The tax validity is taken at the machine's current date as short date text, not at
            ' fecha.
            Me.ParamComercial.LeerImpuestos(Me.ParamComercial, Me.CollVigencia, Date.Now.ToShortDateString)
            Me.Impuestos = Me.ParamComercial.Impuestos

            ' Holds 21 slots, indices 0 through 20.
            Me.Tab_ImptosLP = New Object(20) {}

            ' Tab_ImptosMatrix is filled by reference; a missing or circular precedent fails the
            ' whole initialisation.
            If Not Initialize_Imptos(Me.Impuestos, Me.Tab_ImptosMatrix) Then Exit Function

            Me.ParamComercial.LeerPeriodos(Me.ParamComercial)
            Me.Periodos = Me.ParamComercial.Periodos

            Me.FormatDecCantidad = "#,##0" & IIf(Me.DecimalesCantidad <= 0, "", "." & StrDup(Me.DecimalesCantidad, "0"))

            Me.ParamComercial.LeerTabCod(Me.ParamComercial)
            Me.Tabcod = Me.ParamComercial.Tabcod

            Me.ParamComercial.LeerTabCodContab(Me.ParamComercial)
            Me.TabcodContab = Me.ParamComercial.TabcodContab

            Me.ParamComercial.LeerBODEGAS(Me.ParamComercial)
            Me.Bodegas = Me.ParamComercial.Bodegas

            Me.ParamComercial.LeerCondpagoVentas(Me.ParamComercial)
            ' Both payment condition readers publish through the same Pagos property, so each
            ' collection is taken immediately after its own reader.
            Me.CondPagoVentas = Me.ParamComercial.Pagos

            Me.ParamComercial.LeerCondpagoCompras(Me.ParamComercial)
            Me.CondPagoCompras = Me.ParamComercial.Pagos

            Me.ParamComercial.LeerParametrosComercial(Me.ParamComercial)
            Me.DecimalesCantidad = Me.ParamComercial.DecimalesCantidad
            Me.ParamXBodega = Me.ParamComercial.ParamXBodega
            Me.FechaDoctoCP = Me.ParamComercial.FechaDoctoCP
            ' Forced to False whatever the stored configuration holds.
            Me.StockXLinea = False

            Me.ImpFiscalSWAutocorte = Me.ParamComercial.ImpFiscalSWAutocorte
            Me.ImpFiscalSWSubtotal = Me.ParamComercial.ImpFiscalSWSubtotal
            Me.OrsanValidaCheque = Me.ParamComercial.OrsanValidaCheque
            Me.OrsanOrigen = Me.ParamComercial.OrsanOrigen
            Me.OrsanUsuario = Me.ParamComercial.OrsanUsuario
            Me.OrsanPassword = Me.ParamComercial.OrsanPassword
            Me.OrsanSubcontrato = Me.ParamComercial.OrsanSubcontrato
            Me.ServerPort = Me.ParamComercial.ServerPort
            Me.OrsanDireccionIP = Me.ParamComercial.OrsanDireccionIP

            Me.swPrecioPrecedente = Me.ParamComercial.PrecioPrecedente

            Me.TasaInteresC = Me.ParamComercial.TasaInteresCompuesto
            Me.ParamComercial.LeerContabAux(Me.ParamComercial, "Cliente", Me.AuxCliente, Me.ModoCtaCte)

            Me.FechaSql = "GetDate()"
            Me.FormatoFechaModifSql = "convert(varchar(30), FechaModif, 121)"
            ParamComercial.LeerFechaServidor(ParamComercial)
            ' ToShortDateString turns the server date into text, which converts back to Date
            ' implicitly, so Sysdate keeps only the date with a midnight time.
            Me.Sysdate = ParamComercial.fechaServidor.ToShortDateString

            Me.ParamComercial.LeerTipoDoctoUB(Me.ParamComercial)
            Me.TipoDoctoUbic = Me.ParamComercial.DoctoUbicaciones

            Me.ClientesBloqueados = Me.ParamComercial.LeerSiConsideraCLientesBloqueados(Me.ParamComercial)
            Me.PermisoReemision = Me.ParamComercial.LeerSiTienePermisoReemision(Me.ParamComercial, Me.usuario, Me.NomSeg)

            ' Created after Impuestos is loaded so Set_Imptos receives the full tax collection.
            Me.CALC = New DBCAlc

            Me.CALC.Set_Imptos(Me.Impuestos)

            Me.ParamComercial.LeerFechaContab(Me.ParamComercial, Me.FechaContab)

            Return True
        End Function
        ''' <summary>
        ''' Assigns each named tax an evaluation order in which every precedent comes before the
        ''' taxes that depend on it. Returns True on success; items are indexed by position, so the
        ''' collection holds at most 20 entries to fit USED.
        ''' </summary>
        Private Function Initialize_Imptos(ByVal TName As Microsoft.VisualBasic.Collection, ByRef TMatrix As Object) As Boolean
            '--------------------------------------------------------------------------------------------------
            Dim X As Integer
            Dim Y As Integer
            Dim moved As Boolean
            Dim listo As Boolean
            ' Row X describes the tax at position X; column 0 is 0 for an unnamed tax, -1 while
            ' pending and then its order number, and columns 1 onward hold its precedent
            ' positions.
            Dim USED(20, 20) As Integer
            Dim CTR_USED As Integer
            Dim PRECE As String
            Dim LASTIMP As Integer
            Dim CTR As Integer
            Dim CTR2 As Integer

            For X = 1 To TName.Count()
                If Len(TName.Item(X).nombre) <> 0 Then
                    LASTIMP = LASTIMP + 1
                    USED(X, 0) = -1
                    ' CTR2 becomes the largest number of two-character precedent codes on any tax;
                    ' precedente "0103" counts 2.
                    If (Len(TName.Item(X).precedente) \ 2 > CTR2) Then CTR2 = Len(TName.Item(X).precedente) \ 2
                End If
            Next

            For X = 1 To TName.Count()
                If USED(X, 0) = -1 Then
                    For Y = 1 To Len(TName.Item(X).precedente) \ 2
                        ' Each two-character pair is read as a position, so "03" gives 3; a
                        ' non-numeric pair gives 0 and is rejected as out of range.
                        USED(X, Y) = Int(Val(Mid$(TName.Item(X).precedente, Y * 2 - 1, 2)))
                        If USED(X, Y) < 1 Or USED(X, Y) > 20 Then
                            MsgBox("Impuesto precedente de " & TName.Item(X).nombre & " no existe", MsgBoxStyle.Critical)
                            Exit Function
                        End If
                        ' The precedent must be a named tax, which the first pass marked with -1.
                        If USED(USED(X, Y), 0) = 0 Then
                            MsgBox("Impuesto precedente de " & TName.Item(X).nombre & " no existe", MsgBoxStyle.Critical)
                            Exit Function
                        End If
                    Next
                End If
            Next

            CTR_USED = 0
            ' Each pass orders every pending tax whose precedents are all already ordered, until a
            ' pass orders none. With tax 1 precedente "02" and tax 2 with none, pass one skips tax
            ' 1 and gives tax 2 order 1, pass two gives tax 1 order 2, and pass three ends the
            ' loop.
            Do
                moved = False
                For X = 1 To 20
                    If USED(X, 0) = -1 Then
                        listo = True
                        For Y = 1 To CTR2
                            ' Columns past a tax's own precedent count are 0 and skipped.
                            If USED(X, Y) <> 0 And USED(USED(X, Y), 0) = -1 Then listo = False : Exit For
                        Next
                        If listo = True Then CTR_USED = CTR_USED + 1 : USED(X, 0) = CTR_USED : moved = True
                    End If
                Next
            Loop While moved = True

            PRECE = ""
            ' Taxes still at -1 wait on each other or on themselves, as a tax whose precedente
            ' names its own position does, so fewer taxes are ordered than were named.
            If CTR_USED <> LASTIMP Then
                For X = 1 To 20
                    If USED(X, 0) = -1 Then
                        PRECE = PRECE & "," & TName.Item(X).nombre
                    End If
                Next X
                ' Mid$ from position 2 drops the leading comma of the name list.
                MsgBox("Referencia circular en precedencia de impuestos entre : " & Mid$(PRECE, 2), MsgBoxStyle.Critical)
                Exit Function
            End If

            ' Row 0 stays unused because order numbers start at 1.
            TMatrix = New Object(LASTIMP, CTR2) {}

            For X = 1 To 20
                CTR_USED = USED(X, 0)
                If (CTR_USED > 0) Then
                    TMatrix(CTR_USED, 0) = X
                    For CTR = 1 To CTR2
                        ' Precedents are stored as order numbers, so with the earlier example row
                        ' 2 holds position 1 in column 0 and order 1 in column 1.
                        If USED(X, CTR) > 0 Then TMatrix(CTR_USED, CTR) = USED(USED(X, CTR), 0)
                    Next
                End If
            Next
            Initialize_Imptos = True
        End Function

        ''' <summary>
        ''' Returns the factor that converts an amount in pMoneda into the document currency: the
        ''' currency's rate on FechaDocto divided by ParidadDocto. A day rate of 900 with
        ''' ParidadDocto 3 gives 300.
        ''' </summary>
        Public Function Get_Tasa(ByVal pMoneda As String, ByVal MonedaDocto As String, ByVal ParidadDocto As Double, ByVal FechaDocto As DateTime) As Double
            '------------------------------------------------------------------
            Dim CTR As Integer
            Dim Q3 As Double
            If pMoneda = MonedaDocto Or Len(pMoneda) = 0 Then Return 1
            ' The base currency has rate 1, so the factor is just the inverse of the document
            ' rate.
            If pMoneda = Me.MonedaBase Then Return 1 / ParidadDocto
            For CTR = 1 To Monedas.Count()
                If Monedas(CTR).Moneda = pMoneda Then
                    Me.ParamComercial.LeerParidadDia(Me.ParamComercial, Monedas.Item(CTR).moneda, FechaDocto)
                    Q3 = Me.ParamComercial.ParidadDia
                    ' A day rate of 0 falls back to the stored rate of the currency.
                    Get_Tasa = IIf(Q3 <> 0, Q3, Monedas.Item(CTR).Paridad)
                    Exit For
                End If
            Next CTR
            ' A currency not found in Monedas leaves Get_Tasa at 0, so the result is 0.
            Return Get_Tasa / ParidadDocto
        End Function

        ''' <summary>
        ''' Makes Moneda the current currency: it sets the shared decimal counts, UnidadDonacion and
        ''' format strings, and returns its rate in Paridad. Returns False with a message when the
        ''' currency is not in Monedas.
        ''' </summary>
        Public Function Setea_Moneda(ByVal param As elvavelComercial, ByVal Moneda As String, ByVal fecha As Date, Optional ByRef Paridad As Double = 1, Optional ByVal GenDoctoSgte As Boolean = False) As Boolean
            '----------------------------------------------------
            Dim Datos As New zennoTec.elvavelPOSDA_ParamGenerales
            Dim PARIDAD_DIA As Double
            If Get_ClassElement(Me.Monedas, Moneda) Is Nothing Then
                MsgBox("Moneda '" & Moneda & "' no está definida", MsgBoxStyle.Critical)
                Exit Function
            End If
            Dim Mon As elvavelMonedas
            Mon = CType(Me.Monedas.Item(Moneda), elvavelMonedas)
            param.LeerParidadDia(param, Mon.Codigo, fecha)
            PARIDAD_DIA = param.ParidadDia
            ' With GenDoctoSgte True the rate passed in is kept; otherwise the day rate is used,
            ' or the stored rate when the day rate is 0.
            If Not GenDoctoSgte Then Paridad = IIf(PARIDAD_DIA <> 0, PARIDAD_DIA, Mon.Paridad)
            ' A zero rate becomes 1 in both modes.
            If Paridad = 0 Then Paridad = 1

            Me.DecimalesMoneda = Mon.Decimales
            Me.DecimalesPrecioMoneda = Mon.DecimalesPrecio
            Me.UnidadDonacion = Mon.UnidadDonacion
            ' Payment decimals and format start equal to those of the currency; Setea_MonedaPago
            ' can change them separately.
            Me.DecimalesPago = Me.DecimalesMoneda

            Me.FormatDecMoneda = "#,##0" & IIf(Me.DecimalesMoneda <= 0, "", "." & StrDup(Me.DecimalesMoneda, "0"))
            Me.FormatDecPago = Me.FormatDecMoneda
            Me.FormatDecPrecioMoneda = "#,##0" & IIf(Me.DecimalesPrecioMoneda <= 0, "", "." & StrDup(Me.DecimalesPrecioMoneda, "0"))

            Return True
        End Function

        ''' <summary>
        ''' Returns the dual currency rate and sets DecimalesBim, touching none of the other shared
        ''' decimals or formats.
        ''' </summary>
        Public Function Setea_MonedaBIM(ByVal param As elvavelComercial, ByVal Moneda As String, ByVal fecha As Date, Optional ByRef Paridad As Double = 1) As Boolean
            '----------------------------------------------------
            Dim datos As New zennoTec.elvavelPOSDA_ParamGenerales
            Dim PARIDAD_DIA As Double
            ' An empty code counts as no dual currency: rate 1, True, and DecimalesBim left as it
            ' was.
            If Len(Moneda) = 0 Then Paridad = 1 : Return True
            If Get_ClassElement(Me.Monedas, Moneda) Is Nothing Then
                MsgBox("Moneda '" & Moneda & "' no está definida", MsgBoxStyle.Critical)
                Exit Function
            End If
            Dim Mon As elvavelMonedas
            Mon = CType(Me.Monedas.Item(Moneda), elvavelMonedas)
            param.LeerParidadDia(param, Mon.Codigo, fecha)
            PARIDAD_DIA = param.ParidadDia
            Paridad = IIf(PARIDAD_DIA <> 0, PARIDAD_DIA, Mon.Paridad)
            If Paridad = 0 Then Paridad = 1
            Me.DecimalesBim = Mon.Decimales

            Return True
        End Function
        ''' <summary>
        ''' Changes only the payment decimals and format, leaving the current currency settings from
        ''' Setea_Moneda in place.
        ''' </summary>
        Public Function Setea_MonedaPago(ByVal param As elvavelComercial, ByVal Moneda As String, ByVal fecha As Date, Optional ByRef Paridad As Double = 1) As Boolean
            '----------------------------------------------------
            Dim PARIDAD_DIA As Double
            If Len(Moneda) = 0 Then Paridad = 1 : Return True
            If Get_ClassElement(Me.Monedas, Moneda) Is Nothing Then
                MsgBox("Moneda '" & Moneda & "' no está definida", MsgBoxStyle.Critical)
                Exit Function
            End If
            Dim Mon As elvavelMonedas
            Mon = CType(Me.Monedas.Item(Moneda), elvavelMonedas)
            param.LeerParidadDia(param, Mon.Codigo, fecha)
            PARIDAD_DIA = param.ParidadDia
            ' Unlike Setea_Moneda, no zero check follows, so a currency with no day rate and a
            ' stored rate of 0 returns 0.
            Paridad = IIf(PARIDAD_DIA <> 0, PARIDAD_DIA, Mon.Paridad)
            Me.DecimalesPago = Mon.Decimales
            Me.FormatDecPago = "#,##0" & IIf(Me.DecimalesPago <= 0, "", "." & StrDup(Me.DecimalesPago, "0"))
            Return True
        End Function
        ''' <summary>
        ''' Only looks up the rate, changing no shared field; an empty code gives 1, and a 0 rate is
        ''' returned as is.
        ''' </summary>
        Public Function BuscarParidad(ByVal param As elvavelComercial, ByVal Moneda As String, ByVal fecha As Date, Optional ByRef Paridad As Double = 1) As Boolean
            '----------------------------------------------------
            Dim PARIDAD_DIA As Double
            If Len(Moneda) = 0 Then Paridad = 1 : Return True
            If Get_ClassElement(Me.Monedas, Moneda) Is Nothing Then
                MsgBox("Moneda '" & Moneda & "' no está definida", MsgBoxStyle.Critical)
                Exit Function
            End If
            Dim Mon As elvavelMonedas
            Mon = CType(Me.Monedas.Item(Moneda), elvavelMonedas)
            param.LeerParidadDia(param, Mon.Codigo, fecha)
            PARIDAD_DIA = param.ParidadDia
            Paridad = IIf(PARIDAD_DIA <> 0, PARIDAD_DIA, Mon.Paridad)
            Return True
        End Function
        Public Sub GetRegistry(ByVal varCODPROD As String, ByVal varCODPROG As String)

        End Sub

        ''' <summary>
        ''' Returns Nothing instead of raising when the key is absent, because the error from Item
        ''' is skipped and the return value keeps its default; the Setea_* methods rely on this to
        ''' test whether a currency exists.
        ''' </summary>
        Private Function Get_ClassElement(ByRef DBCol As Microsoft.VisualBasic.Collection, ByVal Key As Object) As Object
            'Obtiene un elemento de una colección
            On Error Resume Next
            Return DBCol.Item(Key)
        End Function

        ''' <summary>
        ''' VbType uses VarType codes. Empty text becomes 0 for numbers and Date.MinValue for dates.
        ''' Returns False when a conversion fails, and VbValue may then be left unchanged.
        ''' </summary>
        Public Function Text2Vb(ByVal TextValue As String, ByVal VbType As Integer, ByRef VbValue As Object, Optional ByVal Size As Integer = -1) As Boolean
            'TextValue : Valor en formato texto
            'VbType    : Tipo Visual Basic
            'VbValue   : Valor retornado
            'Size      : Longitud
            On Error GoTo L0
            ' Any conversion error jumps to L0, ending with the default return value False.
            Select Case VbType
                Case 8 'VbString
                    VbValue = Trim(TextValue)
                    ' Text is trimmed before being cut, so "  ABCDEF " with Size 3 yields "ABC".
                    If Size > 0 Then VbValue = Left(VbValue, Size)
                Case 5 'VbDouble
                    VbValue = CDbl(IIf(TextValue = "", "0", TextValue))
                    ' For doubles Size is the number of digits to round to; the default -1 skips
                    ' rounding and 0 rounds to a whole number.
                    If Size >= 0 Then VbValue = System.Math.Round(VbValue, Size)
                Case 3, 20 'VbLong, VbInteger
                    VbValue = CLng(IIf(TextValue = "", "0", TextValue))
                Case 7 'VbDate
                    VbValue = CDate(IIf(TextValue = "", Date.MinValue, TextValue))
                Case 11 'VbBoolean
                    ' Only the exact text "S" gives True; any other text gives False.
                    VbValue = TextValue = "S"
                Case 0 'VbEmty
                    If TextValue = "" Then TextValue = "0"
                    ' Empty text becomes "0", one character long, and so yields ""; longer text
                    ' must parse as a date and is returned in general date format.
                    VbValue = IIf(Len(TextValue) > 1, FormatDateTime(CDate(TextValue), DateFormat.GeneralDate), "")
                Case Else
                    VbValue = TextValue
            End Select
            Return True
L0:
        End Function

        ''' <summary>
        ''' Copied from DecimalesMoneda right after the base currency is set during initialisation,
        ''' so it keeps the base currency's decimals when other currencies are set later.
        ''' </summary>
        Public Property DecimalesMonedaBase() As Integer Implements brimeMex.brimeMex.IParamGenerales.DecimalesMonedaBase
            Get
                Return pDecimalesMonedaBase
            End Get
            Set(ByVal value As Integer)
                pDecimalesMonedaBase = value
            End Set
        End Property
    End Class


End Namespace
