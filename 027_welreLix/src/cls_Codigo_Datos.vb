' Holds parameter data for the interfaces imported from elvavelParamGeneralesComercialCE:
' currencies, taxes, periods, sales payment terms, tax validity, series, lots, price lists, code
' tables and stock. In elvavelMonedas, elvavelImpuestos, elvavelPeriodos and the first block of
' elvavelCondpagoventas, a setter hands the incoming value, a number and the instance's varValue
' field to ElvavelGeneral.Text2Vb, then stores whatever varValue holds after that call. Every
' other property stores its value as given, and every getter just returns the field. No class
' checks ranges, and none checks rules between fields, such as a minimum staying below a maximum.
Imports elvavelParamGeneralesComercialCE
''' <summary>
''' Currency parameters behind IParamMonedas. Each instance builds its own ElvavelGeneral, and all
''' of its setters share the one varValue field as scratch space. Each setter therefore reads
''' varValue right after its own Text2Vb call, and at any moment the field holds only the result of
''' the last setter that ran.
''' </summary>
Public Class elvavelMonedas
    Implements elvavelParamGeneralesComercialCE.IParamMonedas


    ' --------------- Definición de las variables  -------------------------

    Private pCodigo As String

    ''' <summary>
    ''' pParidad is a String although the Paridad property is a Double. The setter converts varValue
    ''' to text when it assigns it, and the getter converts that text back to Double using the
    ''' current culture. Text that is not numeric would make the getter throw InvalidCastException.
    ''' </summary>
    Private pParidad As String

    Private pDecimales As Integer

    Private pDecimalesPrecio As Integer

    Private pUnidadDonacion As String

    Private pParidadMin As Double

    Private pParidadMax As Double


    ''' <summary>
    ''' The field is public, so a caller can replace this instance. Every setter below calls through
    ''' it, so it must not be Nothing when a setter runs, or that setter throws
    ''' NullReferenceException.
    ''' </summary>
    Public funGeneral As New ElvavelGeneral
    ''' <summary>
    ''' Output slot for Text2Vb, declared as Object. Each typed field gets its value from here by
    ''' VB's implicit conversion on assignment.
    ''' </summary>
    Private varValue As Object
    'fin del segmento

    ' ------------------ Segmento de Sets de las Propiedades  -------------------------
    Public Property Codigo() As String Implements IParamMonedas.Codigo
        Get
            Codigo = pCodigo
        End Get
        Set(ByVal Value As String)
            ' pCodigo receives varValue, not Value. The stored code is whatever Text2Vb leaves in
            ' that field, which need not equal the text the caller passed.
            funGeneral.Text2Vb(Value, 8, varValue)
            pCodigo = varValue
        End Set
    End Property


    '------------- Segmento de Gets de las Propiedades  -------------------------
    Public Property Paridad() As Double Implements IParamMonedas.Paridad

        Get
            ' Reading a never-set Paridad converts a Nothing string. VB turns that into 0, so a
            ' fresh instance reports a parity of 0 instead of failing.
            Paridad = pParidad
        End Get
        Set(ByVal Value As Double)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' Whatever Text2Vb leaves in varValue is converted to String here and parsed back to
            ' Double by the getter. Both conversions use the current culture, so a value can
            ' differ after the round trip if the culture changes between set and get.
            pParidad = varValue
        End Set
    End Property

    Public Property Decimales() As Integer Implements IParamMonedas.Decimales
        Get
            Decimales = pDecimales
        End Get
        Set(ByVal Value As Integer)
            funGeneral.Text2Vb(Value, 3, varValue)
            ' Converting varValue to Integer rounds any fractional number half to even, so 2.5 is
            ' stored as 2 and 3.5 as 4. Non-numeric text throws InvalidCastException here, after
            ' Text2Vb has already run.
            pDecimales = varValue

        End Set
    End Property

    ''' <summary>
    ''' Kept apart from Decimales. Setting one never changes the other, even though both are
    ''' formatted by the same Text2Vb call with the same number.
    ''' </summary>
    Public Property DecimalesPrecio() As Integer Implements IParamMonedas.DecimalesPrecio
        Get
            DecimalesPrecio = pDecimalesPrecio
        End Get
        Set(ByVal Value As Integer)
            funGeneral.Text2Vb(Value, 3, varValue)
            pDecimalesPrecio = varValue

        End Set
    End Property

    Public Property UnidadDonacion() As String Implements IParamMonedas.UnidadDonacion
        Get
            UnidadDonacion = pUnidadDonacion
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' Same flow as Codigo: the unit is stored as whatever Text2Vb produced, converted to
            ' String.
            pUnidadDonacion = varValue
        End Set
    End Property

    ''' <summary>
    ''' ParidadMax and ParidadMin are stored separately, and nothing compares them. A maximum below
    ''' the minimum is accepted as it stands.
    ''' </summary>
    Public Property ParidadMax() As Double Implements IParamMonedas.ParidadMax
        Get
            ParidadMax = pParidadMax
        End Get
        Set(ByVal Value As Double)
            funGeneral.Text2Vb(Value, 5, varValue)
            ' If Text2Vb leaves varValue as Nothing, the conversion to Double stores 0.
            pParidadMax = varValue

        End Set
    End Property

    Public Property ParidadMin() As Double Implements IParamMonedas.ParidadMin
        Get
            ParidadMin = pParidadMin
        End Get
        Set(ByVal Value As Double)
            funGeneral.Text2Vb(Value, 5, varValue)
            ' Same conversion as ParidadMax: a numeric varValue is stored as a Double, and
            ' non-numeric text throws InvalidCastException.
            pParidadMin = varValue
        End Set
    End Property


End Class
''' <summary>
''' Tax definition behind IParamImpuestos, with a name, description, rate and precedence. Setters
''' format their values through Text2Vb the same way elvavelMonedas does.
''' </summary>
Public Class elvavelImpuestos
    Implements IParamImpuestos
    ' --------------- Definición de las variables  -------------------------
    Private pNombre As String
    ''' <summary>
    ''' Both text fields and the rate are written only through Text2Vb, and none of them is read
    ''' back anywhere else in this class.
    ''' </summary>
    Private pDescripcion As String
    Private pTasa As Double
    Private pPrecedente As String

    ''' <summary>
    ''' Per-instance ElvavelGeneral and a scratch varValue, with the same sharing rule between
    ''' setters as in elvavelMonedas.
    ''' </summary>
    Public funGeneral As New ElvavelGeneral
    Private varValue As Object
    ' -------------------------------------------------------------------------

    ' ------------------ Segmento de Sets de las Propiedades  -------------------------
    Public Property Descripcion() As String Implements IParamImpuestos.Descripcion
        Get
            Descripcion = pDescripcion
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' The description stored is varValue after Text2Vb, converted to String. Nothing in
            ' varValue stays Nothing.
            pDescripcion = varValue
        End Set
    End Property

    Public Property Nombre() As String Implements IParamImpuestos.Nombre
        Get
            Nombre = pNombre
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' Nombre follows the same steps as Descripcion, but the two values are kept
            ' independent of each other.
            pNombre = varValue
        End Set
    End Property

    '------------- Segmento de Gets de las Propiedades  -------------------------
    Public Property Tasa() As Double Implements IParamImpuestos.Tasa
        Get
            Tasa = pTasa
        End Get
        Set(ByVal Value As Double)
            funGeneral.Text2Vb(Value, 5, varValue)
            ' pTasa takes varValue converted to Double. Nothing becomes 0, and non-numeric text
            ' throws InvalidCastException at this assignment.
            pTasa = varValue
        End Set
    End Property
    ''' <summary>
    ''' Precedente calls Text2Vb and stores the result that call leaves in varValue.
    ''' </summary>
    Public Property Precedente() As String Implements IParamImpuestos.Precedente
        Get
            Precedente = pPrecedente
        End Get

        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pPrecedente = varValue

        End Set
    End Property

End Class
''' <summary>
''' Period key and period text behind IPeriodos. Both setters pass their value through Text2Vb with
''' the same number and store the result in String form.
''' </summary>
Public Class elvavelPeriodos
    Implements IPeriodos
    ' --------------- Definición de las variables  -------------------------
    Private pClave As String
    Private pPeriodo As String

    Public funGeneral As New ElvavelGeneral
    Private varValue As Object
    'fin del segmento

    ' ------------------ Segmento de Sets de las Propiedades  -------------------------
    Public Property Clave() As String Implements IPeriodos.Clave
        Get
            Clave = pClave
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' The key is stored as Text2Vb's output, so two inputs that Text2Vb maps to the same
            ' result end up as identical keys.
            pClave = varValue
        End Set
    End Property


    '------------- Segmento de Gets de las Propiedades  -------------------------
    Public Property Periodo() As String Implements IPeriodos.Periodo

        Get
            Periodo = pPeriodo
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' Same flow as Clave, and it shares the same varValue, so the field holds whichever of
            ' the two setters ran last.
            pPeriodo = varValue

        End Set
    End Property
    'fin del segmento
End Class
''' <summary>
''' Sales payment terms behind ICondPagoVentas. The properties from Bloqueado through Vigencia pass
''' through Text2Vb before they are stored. Those from Descripcion onward store the caller's value
''' directly, so the two groups can differ in format.
''' </summary>
Public Class elvavelCondpagoventas
    Implements ICondPagoVentas
    'PROPDESC(FechaBasadaEn)    Fecha para Basar la Venta
    'PROPDESC(inicio)     Inicio del Inicio
    'PROPDESC(MESES)     Cantidad de Meses origen de la condición de la Pago
    'PROPDESC(DIAS)      Cantidad de  de origen para la condición de Pago
    'PROPDESC(TOLERANCIA)     Tolerancia expresada en Días para el Pago
    'PROPDESC(PLAZOS)     Cantidad de Cuotas que presenta el plazo de la Cobranza
    ' --------------- Definición de las variables  -------------------------
    Private pCodigo As String
    Private pSistema As String
    Private pTipoDoctoPago As String
    Private pCuentaDeclaracion As String
    Private pCuentaPago As String
    Private pVigencia As String
    ''' <summary>
    ''' DiasCuota and NroCuotas are kept as text, unlike DiaCuota. Nothing here checks that they
    ''' hold numbers.
    ''' </summary>
    Private pDiasCuota As String
    Private pNroCuotas As String
    Private pPorc As Double
    Private pDiferido As Integer
    ''' <summary>
    ''' As an Integer this field reads 0 until it is set, and a Nothing in varValue also becomes 0.
    ''' A value of 0 and a value never set therefore look the same.
    ''' </summary>
    Private pDiaCuota As Integer 'Dia de vencimiento(1 al 31) Nullable
    Private pMoneda As String
    Private pcredito As String
    Private pBloqueado As String
    Private pDescripcion As String
    Private pFechabasadaEn As String    'FECHABASADAEN
    Private pInicio As String    'INICIO
    ''' <summary>
    ''' meses, dias, tolerancia and plazos are set directly without Text2Vb. Negative or zero values
    ''' are accepted as they are.
    ''' </summary>
    Private pmeses As Integer  'MESES
    Private pdias As Integer  'DIAS
    Private ptolerancia As Integer  'TOLERANCIA
    Private pplazos As Integer  'PLAZOS

    Private ppagopendiente As String

    Private pTipo As String

    ''' <summary>
    ''' Used only by the setters from Bloqueado through Vigencia. The direct setters further down
    ''' never touch funGeneral or varValue.
    ''' </summary>
    Public funGeneral As New ElvavelGeneral
    Private varValue As Object
    'fin del segmento

    ' ------------------ Segmento de Sets de las Propiedades  -------------------------
    Public Property Bloqueado() As String Implements ICondPagoVentas.Bloqueado
        Get
            Bloqueado = pBloqueado
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pBloqueado = varValue
        End Set
    End Property
    Public Property Codigo() As String Implements ICondPagoVentas.Codigo
        Get
            Codigo = pCodigo
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pCodigo = varValue
        End Set
    End Property

    Public Property credito() As String Implements ICondPagoVentas.credito
        Get
            credito = pcredito
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pcredito = varValue
        End Set
    End Property
    Public Property CuentaDeclaracion() As String Implements ICondPagoVentas.CuentaDeclaracion
        Get
            CuentaDeclaracion = pCuentaDeclaracion
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pCuentaDeclaracion = varValue
        End Set
    End Property

    Public Property CuentaPago() As String Implements ICondPagoVentas.CuentaPago
        Get
            CuentaPago = pCuentaPago
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pCuentaPago = varValue
        End Set
    End Property

    '------------- Segmento de Gets de las Propiedades  -------------------------
    Public Property DiaCuota() As Integer Implements ICondPagoVentas.DiaCuota
        Get
            DiaCuota = pDiaCuota
        End Get

        Set(ByVal Value As Integer)
            funGeneral.Text2Vb(Value, 3, varValue)
            ' Converting varValue to Integer rounds fractions half to even, so 15.5 becomes 16.
            ' Nothing checks that the result lies in any day range.
            pDiaCuota = varValue
        End Set
    End Property
    Public Property DiasCuota() As String Implements ICondPagoVentas.DiasCuota
        Get
            DiasCuota = pDiasCuota
        End Get

        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' Kept as a String, so a list or a single number is stored exactly as Text2Vb returns
            ' it.
            pDiasCuota = varValue
        End Set
    End Property

    Public Property Diferido() As Integer Implements ICondPagoVentas.Diferido
        Get
            Diferido = pDiferido
        End Get
        Set(ByVal Value As Integer)
            funGeneral.Text2Vb(Value, 3, varValue)
            ' Diferido is an Integer, and like DiaCuota it rounds any fractional result from
            ' Text2Vb.
            pDiferido = varValue

        End Set
    End Property

    Public Property Moneda() As String Implements ICondPagoVentas.Moneda
        Get
            Moneda = pMoneda
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            ' The currency code is only stored. Nothing looks it up against elvavelMonedas.
            pMoneda = varValue

        End Set
    End Property
    Public Property NroCuotas() As String Implements ICondPagoVentas.NroCuotas
        Get
            NroCuotas = pNroCuotas
        End Get

        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pNroCuotas = varValue
        End Set
    End Property

    Public Property Porc() As Double Implements ICondPagoVentas.Porc
        Get
            Porc = pPorc
        End Get
        Set(ByVal Value As Double)
            funGeneral.Text2Vb(Value, 5, varValue)
            ' Porc is stored as a Double. Nothing limits it to a percentage range, so 150 or -5
            ' are kept as they are.
            pPorc = varValue

        End Set
    End Property
    Public Property Sistema() As String Implements ICondPagoVentas.Sistema
        Get
            Sistema = pSistema
        End Get
        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pSistema = varValue
        End Set
    End Property
    Public Property TipoDoctoPago() As String Implements ICondPagoVentas.TipoDoctoPago
        Get
            TipoDoctoPago = pTipoDoctoPago
        End Get

        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pTipoDoctoPago = varValue
        End Set
    End Property
    Public Property Vigencia() As String Implements ICondPagoVentas.Vigencia
        Get
            Vigencia = pVigencia
        End Get

        Set(ByVal Value As String)
            funGeneral.Text2Vb(Value, 8, varValue)
            pVigencia = varValue
        End Set
    End Property

    Public Property Descripcion() As String Implements ICondPagoVentas.Descripcion
        Get
            Descripcion = pDescripcion
        End Get
        Set(ByVal Value As String)
            ' Stored without Text2Vb, so the text keeps whatever case, padding and length the
            ' caller gave it. Nothing stays Nothing.
            pDescripcion = Value
        End Set
    End Property
    Public Property dias() As Integer Implements ICondPagoVentas.dias
        Get
            dias = pdias
        End Get
        Set(ByVal Value As Integer)
            ' dias is read and written with no conversion or check.
            pdias = Value
        End Set
    End Property
    Public Property FechabasadaEn() As String Implements ICondPagoVentas.FechabasadaEn
        Get
            FechabasadaEn = pFechabasadaEn
        End Get
        Set(ByVal Value As String)
            ' FechabasadaEn and Inicio are strings. No date parsing happens here, so any text is
            ' accepted.
            pFechabasadaEn = Value
        End Set
    End Property
    Public Property Inicio() As String Implements ICondPagoVentas.Inicio
        Get
            Inicio = pInicio
        End Get
        Set(ByVal Value As String)
            pInicio = Value
        End Set
    End Property
    Public Property meses() As Integer Implements ICondPagoVentas.meses
        Get
            meses = pmeses
        End Get
        Set(ByVal Value As Integer)
            ' meses is independent of dias. Nothing combines the two values in this class.
            pmeses = Value
        End Set
    End Property
    Public Property pagopendiente() As String Implements ICondPagoVentas.pagopendiente
        Get
            pagopendiente = ppagopendiente
        End Get
        Set(ByVal Value As String)
            ' pagopendiente is a plain string, stored as given.
            ppagopendiente = Value
        End Set
    End Property

    Public Property plazos() As Integer Implements ICondPagoVentas.plazos
        Get
            plazos = pplazos
        End Get
        Set(ByVal Value As Integer)
            ' plazos is an Integer that is not related to NroCuotas, which is text set through
            ' Text2Vb. The two can hold different counts.
            pplazos = Value
        End Set
    End Property
    Public Property tolerancia() As Integer Implements ICondPagoVentas.tolerancia
        Get
            tolerancia = ptolerancia
        End Get
        Set(ByVal Value As Integer)
            ' tolerancia is stored as given. Negative values are accepted.
            ptolerancia = Value
        End Set
    End Property
    Public Property Tipo() As String Implements ICondPagoVentas.Tipo
        Get
            Tipo = pTipo
        End Get
        Set(ByVal Value As String)
            ' Tipo is stored directly, like the other properties that follow Descripcion.
            pTipo = Value
        End Set
    End Property
End Class
''' <summary>
''' Tax validity settings behind IVigenciaImpuestos. It has no ElvavelGeneral, so every value is
''' stored exactly as passed.
''' </summary>
Public Class elvavelVigenciaImpuestos
    Implements IVigenciaImpuestos
    'PROPDESC(varsvig)          Variables que se evaluan de la tabla de Tarifas
    'PROPDESC(Formula)          Formula de la Base Imponible
    ' -------------------------------------------------------------------------
    Private pVarsvigF() As Object
    ''' <summary>
    ''' The two arrays are exposed as Object through the interface but stored as Object().
    ''' </summary>
    Private pVarsvigP() As Object
    Private pFormula As String
    Private pFecha As Boolean

    ''' <summary>
    ''' The setter casts Value to Object(). A String() works through array covariance, and Nothing
    ''' is allowed, but an Integer() or a single scalar throws InvalidCastException.
    ''' </summary>
    Public Property VarsvigF() As Object Implements IVigenciaImpuestos.VarsvigF
        Get
            VarsvigF = pVarsvigF
        End Get
        Set(ByVal Value As Object)
            ' Only the array reference is kept. Elements the caller changes afterwards show
            ' through VarsvigF, and the reverse also holds.
            pVarsvigF = Value
        End Set
    End Property
    Public Property VarsvigP() As Object Implements IVigenciaImpuestos.VarsvigP
        Get
            VarsvigP = pVarsvigP
        End Get
        Set(ByVal Value As Object)
            ' VarsvigP follows the same casting and shared-reference rules as VarsvigF.
            pVarsvigP = Value
        End Set
    End Property
    Public Property Formula() As String Implements IVigenciaImpuestos.Formula
        Get
            Formula = pFormula
        End Get
        Set(ByVal Value As String)
            ' The formula is kept as raw text. Nothing here parses or evaluates it.
            pFormula = Value
        End Set
    End Property

    Public Property Fecha() As Boolean Implements IVigenciaImpuestos.Fecha
        Get
            Fecha = pFecha
        End Get
        Set(ByVal Value As Boolean)
            ' Fecha is a Boolean flag. It reads False until it is set.
            pFecha = Value
        End Set
    End Property

End Class
''' <summary>
''' Generic code and description pair behind IGeneral, with no formatting.
''' </summary>
Public Class elvavelClassGeneral
    Implements IGeneral

    Private pcodigo As String
    Private pDescripcion As String

    Public Property Codigo() As String Implements IGeneral.Codigo
        Get
            Codigo = pcodigo
        End Get
        Set(ByVal Value As String)
            pcodigo = Value
        End Set
    End Property
    ''' <summary>
    ''' Declared without As, this property is an Object. The setter converts its value to String, so
    ''' 12 is stored as "12" and Nothing stays Nothing. The getter returns that string typed as
    ''' Object.
    ''' </summary>
    Public Property Descripcion() Implements IGeneral.Descripcion
        Get
            Descripcion = pDescripcion
        End Get
        Set(ByVal Value)
            pDescripcion = Value
        End Set
    End Property
End Class
''' <summary>
''' A serial number with a quantity behind ISeries, stored as given.
''' </summary>
Public Class ElvavelSeries
    Implements ISeries
    'PROPDESC(Serie)          Serie de la transaccion
    'PROPDESC(Cantidad  )          cantidad
    Private pSerie As String
    Private pCantidad As Double
    Public Property Cantidad() As Double Implements ISeries.Cantidad
        Get
            Cantidad = pCantidad
        End Get
        Set(ByVal Value As Double)
            ' The quantity is not checked, so zero and negative values are kept.
            pCantidad = Value
        End Set
    End Property
    Public Property Serie() As String Implements ISeries.Serie
        Get
            Serie = pSerie
        End Get
        Set(ByVal Value As String)
            pSerie = Value
        End Set
    End Property
End Class
''' <summary>
''' A lot with two quantities behind ILotes. Cantidad and CantidadS are independent, and nothing
''' keeps either one below the other.
''' </summary>
Public Class ElvavelLotes
    Implements ILotes
    'PROPDESC(Lote)          Lote de la transaccion
    'PROPDESC(Cantidad  )          cantidad
    Private pLote As String
    Private pCantidad As Double
    ''' <summary>
    ''' CantidadS has no relation to Cantidad in this class. Its meaning comes from the callers that
    ''' fill it.
    ''' </summary>
    Private pCantidadS As Double
    Public Property Cantidad() As Double Implements ILotes.Cantidad
        Get
            Cantidad = pCantidad
        End Get
        Set(ByVal Value As Double)
            pCantidad = Value
        End Set
    End Property
    Public Property Lote() As String Implements ILotes.Lote
        Get
            Lote = pLote
        End Get
        Set(ByVal Value As String)
            pLote = Value
        End Set
    End Property
    Public Property CantidadS() As Double Implements ILotes.CantidadS
        Get
            CantidadS = pCantidadS
        End Get
        Set(ByVal Value As Double)
            pCantidadS = Value
        End Set
    End Property
End Class
''' <summary>
''' Combines a serial number and a lot with a warehouse, a location and an expiry date, behind
''' ISerieLote. All values are stored as given.
''' </summary>
Public Class ElvavelLotesSeries
    Implements ISerieLote
    ' PROPDESC(Serie)         Serie
    'PROPDESC(Lote)           Lote
    'PROPDESC(Cantidad)   cantidad
    Private pSerie As String
    Private pLote As String
    Private pCantidad As Double
    Private pCantidadS As Double
    Private pBodega As String
    Private pUbicacion As String
    ''' <summary>
    ''' As a Date, this reads Date.MinValue (1/1/0001) until it is set. Callers cannot tell an unset
    ''' date from a real one unless they compare against that value.
    ''' </summary>
    Private pFechaVcto As Date
    Public Property Cantidad() As Double Implements ISerieLote.Cantidad
        Get
            Cantidad = pCantidad
        End Get
        Set(ByVal Value As Double)
            pCantidad = Value
        End Set
    End Property
    Public Property CantidadS() As Double Implements ISerieLote.CantidadS
        Get
            CantidadS = pCantidadS
        End Get
        Set(ByVal Value As Double)
            ' CantidadS is independent of Cantidad, as in ElvavelLotes.
            pCantidadS = Value
        End Set
    End Property

    Public Property Serie() As String Implements ISerieLote.Serie
        Get
            Serie = pSerie
        End Get
        Set(ByVal Value As String)
            pSerie = Value
        End Set
    End Property

    Public Property Lote() As String Implements ISerieLote.Lote
        Get
            Lote = pLote
        End Get
        Set(ByVal Value As String)
            pLote = Value
        End Set
    End Property

    Public Property Bodega() As String Implements ISerieLote.Bodega
        Get
            Bodega = pBodega
        End Get
        Set(ByVal Value As String)
            ' Bodega is a String here, as it is in ElvavelStockSeleccionados.
            pBodega = Value
        End Set
    End Property


    Public Property FechaVcto() As Date Implements ISerieLote.FechaVcto
        Get
            FechaVcto = pFechaVcto
        End Get
        Set(ByVal Value As Date)
            pFechaVcto = Value
        End Set
    End Property

    Public Property Ubicacion() As String Implements ISerieLote.Ubicacion
        Get
            Ubicacion = pUbicacion
        End Get
        Set(ByVal Value As String)
            pUbicacion = Value
        End Set
    End Property
End Class
''' <summary>
''' Price-list settings behind IListasdePrecio. The class only stores values and does no database
''' work itself.
''' </summary>
Public Class ElvavelListasDePrecios
    Implements IListasdePrecio
    Private pLisPrecio As String
    ''' <summary>
    ''' StrConexion and ConexionGL are set separately, and nothing checks that the connection was
    ''' opened with this string.
    ''' </summary>
    Private pStrConexion As String
    Private pConexionGL As SqlClient.SqlConnection
    Private pUsuario As String
    Private pFec_Inicio As Date
    ''' <summary>
    ''' Fec_Inicio and Fec_Final default to Date.MinValue and are not compared, so an end date
    ''' before the start date is accepted.
    ''' </summary>
    Private pFec_Final As Date
    Private pPrecioNeto As Boolean
    Private pIdLisPrecio As Long
    Private pIdxImpto As Integer
    ''' <summary>
    ''' The start and end times are text. Nothing parses them or compares them here, and ReqHora is
    ''' an independent flag.
    ''' </summary>
    Private pHora_Inicio As String
    Private pHora_Final As String
    Private pReqHora As Boolean
    Private pDescNoSupervisado As Boolean

    Public Property ConexionGL() As SqlClient.SqlConnection Implements IListasdePrecio.ConexionGL
        Get
            ConexionGL = pConexionGL
        End Get
        Set(ByVal Value As SqlClient.SqlConnection)
            ' Only the reference is kept. This class never opens, closes or disposes the
            ' connection, so whoever created it must manage its lifetime.
            pConexionGL = Value
        End Set
    End Property


    Public Property DescNoSupervisado() As Boolean Implements IListasdePrecio.DescNoSupervisado
        Get
            DescNoSupervisado = pDescNoSupervisado
        End Get
        Set(ByVal Value As Boolean)
            pDescNoSupervisado = Value
        End Set
    End Property

    Public Property Fec_Final() As Date Implements IListasdePrecio.Fec_Final
        Get
            Fec_Final = pFec_Final
        End Get
        Set(ByVal Value As Date)
            pFec_Final = Value
        End Set
    End Property

    Public Property Fec_Inicio() As Date Implements IListasdePrecio.Fec_Inicio
        Get
            Fec_Inicio = pFec_Inicio
        End Get
        Set(ByVal Value As Date)
            pFec_Inicio = Value
        End Set
    End Property

    Public Property Hora_Final() As String Implements IListasdePrecio.Hora_Final
        Get
            Hora_Final = pHora_Final
        End Get
        Set(ByVal Value As String)
            pHora_Final = Value
        End Set
    End Property

    Public Property Hora_Inicio() As String Implements IListasdePrecio.Hora_Inicio
        Get
            Hora_Inicio = pHora_Inicio
        End Get
        Set(ByVal Value As String)
            pHora_Inicio = Value
        End Set
    End Property

    Public Property IdLisPrecio() As Long Implements IListasdePrecio.IdLisPrecio
        Get
            IdLisPrecio = pIdLisPrecio
        End Get
        Set(ByVal Value As Long)
            pIdLisPrecio = Value
        End Set
    End Property

    Public Property IdxImpto() As Integer Implements IListasdePrecio.IdxImpto
        Get
            IdxImpto = pIdxImpto
        End Get
        Set(ByVal Value As Integer)
            ' IdxImpto is an Integer index stored as given. Nothing here checks it against any tax
            ' collection.
            pIdxImpto = Value
        End Set
    End Property

    Public Property LisPrecio() As String Implements IListasdePrecio.LisPrecio
        Get
            LisPrecio = pLisPrecio
        End Get
        Set(ByVal Value As String)
            pLisPrecio = Value
        End Set
    End Property

    Public Property PrecioNeto() As Boolean Implements IListasdePrecio.PrecioNeto
        Get
            PrecioNeto = pPrecioNeto
        End Get
        Set(ByVal Value As Boolean)
            pPrecioNeto = Value
        End Set
    End Property


    Public Property ReqHora() As Boolean Implements IListasdePrecio.ReqHora
        Get
            ReqHora = pReqHora
        End Get
        Set(ByVal Value As Boolean)
            pReqHora = Value
        End Set
    End Property

    Public Property StrConexion() As String Implements IListasdePrecio.StrConexion
        Get
            StrConexion = pStrConexion
        End Get
        Set(ByVal Value As String)
            pStrConexion = Value
        End Set
    End Property

    Public Property Usuario() As String Implements IListasdePrecio.Usuario
        Get
            Usuario = pUsuario
        End Get
        Set(ByVal Value As String)
            pUsuario = Value
        End Set
    End Property
End Class
Public Class ElvavelTabcodD
    Implements ITabCod


    Private ptitulo As String
    Private pCodigo As String
    Private pTabla As String
    Private pcheck As Boolean
    ''' <summary>
    ''' A VB Collection, whose items are numbered from 1. It stays Nothing until it is set, and the
    ''' setter keeps the caller's reference instead of a copy.
    ''' </summary>
    Private pValores As Collection
    Private pTipo As String

    Private pTipoDato As String
    ''' <summary>
    ''' Secuencia is an Integer that reads 0 until it is set.
    ''' </summary>
    Private pSecuencia As Integer
    Public Property check() As Boolean Implements ITabCod.check
        Get
            check = pcheck

        End Get
        Set(ByVal Value As Boolean)
            pcheck = Value

        End Set
    End Property
    Public Property Codigo() As String Implements ITabCod.Codigo
        Get
            Codigo = pCodigo

        End Get
        Set(ByVal Value As String)
            pCodigo = Value
        End Set
    End Property

    Public Property Tabla() As String Implements ITabCod.Tabla
        Get
            Tabla = pTabla

        End Get
        Set(ByVal Value As String)
            pTabla = Value
        End Set
    End Property
    Public Property titulo() As String Implements ITabCod.titulo
        Get
            titulo = ptitulo

        End Get
        Set(ByVal Value As String)
            ptitulo = Value
        End Set
    End Property
    Public Property Valores() As Collection Implements ITabCod.Valores
        Get
            Valores = pValores
        End Get
        Set(ByVal Value As Collection)
            pValores = Value
        End Set
    End Property

    Public Property Tipo() As String Implements ITabCod.Tipo
        Get
            Tipo = pTipo
        End Get
        Set(ByVal Value As String)

            pTipo = Value
        End Set
    End Property
    Public Property TipoDato() As String Implements ITabCod.TipoDato
        Get
            TipoDato = pTipoDato
        End Get
        Set(ByVal Value As String)

            pTipoDato = Value
        End Set
    End Property
    Public Property Secuencia() As Integer Implements ITabCod.Secuencia
        Get
            Secuencia = pSecuencia
        End Get
        Set(ByVal Value As Integer)

            pSecuencia = Value
        End Set
    End Property

End Class
''' <summary>
''' Stock figures for one product behind IStock, all stored as given, with one optional lot and a
''' line number.
''' </summary>
Public Class ElvavelStock
    Implements IStock
    Private pProducto As String
    Private pfecha As Date
    Private pStock As Double
    Private pStockFuturo As Double
    Private pStockP As Double
    Private pStockPFuturo As Double
    Private pStockMinimo As Double
    ''' <summary>
    ''' Stored as a Double, so a warehouse code with letters or leading zeros cannot be kept here.
    ''' For example, "007" would be held as 7.
    ''' </summary>
    Private pBodega As Double
    Private pcantidad As Double
    ''' <summary>
    ''' plinea is a Long, the same type as ElvavelStockSeleccionados.linea, so copying between the
    ''' two needs no conversion.
    ''' </summary>
    Private plinea As Long
    Private pUnidad As String
    ''' <summary>
    ''' Key is free text. This class does not build it from the other fields.
    ''' </summary>
    Private pKey As String
    Private pLote As String
    Public Property Lote() As String Implements IStock.Lote
        Get
            Lote = pLote
        End Get
        Set(ByVal Value As String)
            pLote = Value
        End Set
    End Property
    ''' <summary>
    ''' Bodega is a Double here but a String in ElvavelStockSeleccionados. Moving a value between
    ''' the two converts it.
    ''' </summary>
    Public Property Bodega() As Double Implements IStock.Bodega
        Get
            Bodega = pBodega
        End Get
        Set(ByVal Value As Double)
            pBodega = Value
        End Set
    End Property

    Public Property fecha() As Date Implements IStock.fecha
        Get
            fecha = pfecha
        End Get
        Set(ByVal Value As Date)
            pfecha = Value
        End Set
    End Property


    Public Property Stock() As Double Implements IStock.Stock
        Get
            Stock = pStock
        End Get
        Set(ByVal Value As Double)
            pStock = Value
        End Set
    End Property
    Public Property StockFuturo() As Double Implements IStock.StockFuturo
        Get
            StockFuturo = pStockFuturo
        End Get
        Set(ByVal Value As Double)
            pStockFuturo = Value
        End Set
    End Property

    Public Property StockMinimo() As Double Implements IStock.StockMinimo
        Get
            StockMinimo = pStockMinimo
        End Get
        Set(ByVal Value As Double)
            ' StockMinimo is not compared with Stock or StockP, so a stock level below the minimum
            ' raises nothing here.
            pStockMinimo = Value
        End Set
    End Property
    Public Property StockP() As Double Implements IStock.StockP
        Get
            StockP = pStockP
        End Get
        Set(ByVal Value As Double)
            pStockP = Value
        End Set
    End Property
    Public Property StockPFuturo() As Double Implements IStock.StockPFuturo
        Get
            StockPFuturo = pStockPFuturo
        End Get
        Set(ByVal Value As Double)
            pStockPFuturo = Value
        End Set
    End Property
    Public Property Cantidad() As Double Implements IStock.Cantidad
        Get
            Cantidad = pcantidad
        End Get
        Set(ByVal Value As Double)
            pcantidad = Value
        End Set
    End Property
    Public Property Linea() As Long Implements IStock.Linea
        Get
            Linea = plinea
        End Get
        Set(ByVal Value As Long)
            plinea = Value
        End Set
    End Property
    Public Property Unidad() As String Implements IStock.Unidad
        Get
            Unidad = pUnidad
        End Get
        Set(ByVal Value As String)
            pUnidad = Value
        End Set
    End Property


    Public Property Producto() As String Implements IStock.Producto
        Get
            Producto = pProducto
        End Get
        Set(ByVal Value As String)
            pProducto = Value
        End Set
    End Property
    Public Property Key() As String Implements IStock.Key
        Get
            Key = pKey
        End Get
        Set(ByVal Value As String)
            pKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty constructor. Strings start as Nothing, numbers as 0 and fecha as Date.MinValue.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
''' <summary>
''' Plain public fields with no interface and no formatting. It mirrors most of ElvavelStock, adds
''' Ubicacion, and has no fecha or future stock.
''' </summary>
Public Class ElvavelStockSeleccionados

    Public Producto As String
    ''' <summary>
    ''' Text here, while ElvavelStock.Bodega is a Double. Copying 3 from there yields "3", and
    ''' copying back requires the text to be numeric.
    ''' </summary>
    Public Bodega As String
    Public Ubicacion As String
    Public Stock As Double
    Public StockP As Double
    Public StockMinimo As Double
    ''' <summary>
    ''' Public fields can be written directly. Unlike the property-based classes, there is no setter
    ''' here to add logic to later without changing callers.
    ''' </summary>
    Public cantidad As Double
    Public linea As Long
    Public Unidad As String
    Public Key As String
    Public Lote As String

End Class
