' Exposes the state of TDocumentoDetalle as read/write properties that pass values straight to and
' from g-prefixed fields of the same class, with no conversion, validation or side effect. The
' values come in parallel groups: a plain set (Precio, Neto, SubTotal, Total, PorcentajeDr to
' PorcentajeDr5), an Ingreso set and a Bimoneda set, plus Long values such as idDocto, idDoctoDet,
' Linea and Secuencia. Many amounts and percentages are typed String, and several properties have
' no As clause and so are Object, which leaves any parsing or arithmetic to the code that reads
' them. No property reads or writes another, so they can be set in any order. RecordFound is the
' only read-only property.
Partial Public Class TDocumentoDetalle

#Region "Variable privadas"


#End Region

#Region " Propiedades"


    ''' <summary>
    ''' A property with no access modifier is Public by default inside a class. The
    ''' ValPorcentajeDr1Ingreso to ValPorcentajeDr5Ingreso properties form one numbered set, and
    ''' each stores its text unchanged, so "12.5", "" and "abc" are all accepted and returned
    ''' exactly as given.
    ''' </summary>
    Property ValPorcentajeDr1Ingreso As String
        Get
            Return Me.gValPorcentajeDr1Ingreso
        End Get
        Set(value As String)
            Me.gValPorcentajeDr1Ingreso = value
        End Set
    End Property

    Property ValPorcentajeDr2Ingreso As String
        Get
            Return Me.gValPorcentajeDr2Ingreso
        End Get
        Set(value As String)
            Me.gValPorcentajeDr2Ingreso = value
        End Set
    End Property

    Property ValPorcentajeDr3Ingreso As String
        Get
            Return Me.gValPorcentajeDr3Ingreso
        End Get
        Set(value As String)
            Me.gValPorcentajeDr3Ingreso = value
        End Set
    End Property

    Property ValPorcentajeDr4Ingreso As String
        Get
            Return Me.gValPorcentajeDr4Ingreso
        End Get
        Set(value As String)
            Me.gValPorcentajeDr4Ingreso = value
        End Set
    End Property

    Property ValPorcentajeDr5Ingreso As String
        Get
            Return Me.gValPorcentajeDr5Ingreso
        End Get
        Set(value As String)
            Me.gValPorcentajeDr5Ingreso = value
        End Set
    End Property

    ''' <summary>
    ''' This starts the Bimoneda set, numbered 1 to 5 like the Ingreso set above. Each member is a
    ''' String, so a value such as "10" must be parsed by the caller before any arithmetic.
    ''' </summary>
    Property ValPorcentajeDr1Bimoneda As String
        Get
            Return Me.gValPorcentajeDr1Bimoneda
        End Get
        Set(value As String)
            Me.gValPorcentajeDr1Bimoneda = value
        End Set
    End Property

    Property ValPorcentajeDr2Bimoneda As String
        Get
            Return Me.gValPorcentajeDr2Bimoneda
        End Get
        Set(value As String)
            Me.gValPorcentajeDr2Bimoneda = value
        End Set
    End Property

    Property ValPorcentajeDr3Bimoneda As String
        Get
            Return Me.gValPorcentajeDr3Bimoneda
        End Get
        Set(value As String)
            Me.gValPorcentajeDr3Bimoneda = value
        End Set
    End Property

    Property ValPorcentajeDr4Bimoneda As String
        Get
            Return Me.gValPorcentajeDr4Bimoneda
        End Get
        Set(value As String)
            Me.gValPorcentajeDr4Bimoneda = value
        End Set
    End Property

    Property ValPorcentajeDr5Bimoneda As String
        Get
            Return Me.gValPorcentajeDr5Bimoneda
        End Get
        Set(value As String)
            Me.gValPorcentajeDr5Bimoneda = value
        End Set
    End Property

    ''' <summary>
    ''' This property is stored as String, while Costo further down has no As clause and is Object,
    ''' so copying between the two crosses a type difference.
    ''' </summary>
    Property CostoBimoneda As String
        Get
            Return Me.gCostoBimoneda
        End Get
        Set(value As String)
            Me.gCostoBimoneda = value
        End Set
    End Property

    Property CupBimoneda As String
        Get
            Return Me.gCupBimoneda
        End Get
        Set(value As String)
            Me.gCupBimoneda = value
        End Set
    End Property

    ''' <summary>
    ''' MontoAsignado and MontoAsignadoIngreso are separate fields, and setting one never updates
    ''' the other.
    ''' </summary>
    Property MontoAsignado As String
        Get
            Return Me.gMontoAsignado
        End Get
        Set(value As String)
            Me.gMontoAsignado = value
        End Set
    End Property

    ''' <summary>
    ''' Analisis21 to Analisis30 are ten independent String slots with identical pass-through
    ''' bodies, and none of them checks, trims or rejects its input.
    ''' </summary>
    Property Analisis21 As String
        Get
            Return Me.gAnalisis21
        End Get
        Set(value As String)
            Me.gAnalisis21 = value
        End Set
    End Property

    Property Analisis22 As String
        Get
            Return Me.gAnalisis22
        End Get
        Set(value As String)
            Me.gAnalisis22 = value
        End Set
    End Property

    Property Analisis23 As String
        Get
            Return Me.gAnalisis23
        End Get
        Set(value As String)
            Me.gAnalisis23 = value
        End Set
    End Property

    Property Analisis24 As String
        Get
            Return Me.gAnalisis24
        End Get
        Set(value As String)
            Me.gAnalisis24 = value
        End Set
    End Property

    Property Analisis25 As String
        Get
            Return Me.gAnalisis25
        End Get
        Set(value As String)
            Me.gAnalisis25 = value
        End Set
    End Property

    Property Analisis26 As String
        Get
            Return Me.gAnalisis26
        End Get
        Set(value As String)
            Me.gAnalisis26 = value
        End Set
    End Property

    Property Analisis27 As String
        Get
            Return Me.gAnalisis27
        End Get
        Set(value As String)
            Me.gAnalisis27 = value
        End Set
    End Property

    Property Analisis28 As String
        Get
            Return Me.gAnalisis28
        End Get
        Set(value As String)
            Me.gAnalisis28 = value
        End Set
    End Property

    Property Analisis29 As String
        Get
            Return Me.gAnalisis29
        End Get
        Set(value As String)
            Me.gAnalisis29 = value
        End Set
    End Property

    Property Analisis30 As String
        Get
            Return Me.gAnalisis30
        End Get
        Set(value As String)
            Me.gAnalisis30 = value
        End Set
    End Property

    Property Receta As String
        Get
            Return Me.gReceta
        End Get
        Set(value As String)
            Me.gReceta = value
        End Set
    End Property

    ''' <summary>
    ''' The Long setters accept zero and negative values as passed. A value outside the Long range
    ''' fails in the caller's conversion before this setter runs.
    ''' </summary>
    Property CuotaContrato As Long
        Get
            Return Me.gCuotaContrato
        End Get
        Set(value As Long)
            Me.gCuotaContrato = value
        End Set
    End Property

    Property SecuenciaKit As Long
        Get
            Return Me.gSecuenciaKit
        End Get
        Set(value As Long)
            Me.gSecuenciaKit = value
        End Set
    End Property

    ''' <summary>
    ''' idDoctoDet and idDocto are kept as two separate Long values, and setting one never changes
    ''' the other, so keeping them consistent is up to the caller.
    ''' </summary>
    Property idDoctoDet As Long
        Get
            Return Me.gidDoctoDet
        End Get
        Set(value As Long)
            Me.gidDoctoDet = value

        End Set
    End Property

    Property idDocto As Long
        Get
            Return Me.gidDocto
        End Get
        Set(value As Long)
            Me.gidDocto = value

        End Set
    End Property

    Property MontoAsignadoIngreso As String
        Get
            Return Me.gMontoAsignadoIngreso
        End Get
        Set(value As String)
            Me.gMontoAsignadoIngreso = value
        End Set
    End Property


    ''' <summary>
    ''' The getter assigns to the property name, which in VB sets the return value, so it behaves
    ''' the same as the Return form used above.
    ''' </summary>
    Public Property Correlativo() As Long
        Get
            Correlativo = Me.gCorrelativo
        End Get
        Set(Value As Long)
            Me.gCorrelativo = Value
        End Set
    End Property

    ''' <summary>
    ''' Cantidad has no As clause, so the property and its Value parameter are Object. It accepts
    ''' numbers, strings or Nothing, and any implicit conversion to the field's type happens on the
    ''' assignment inside Set.
    ''' </summary>
    Public Property Cantidad()
        Get
            Cantidad = Me.gCantidad
        End Get
        Set(Value)
            Me.gCantidad = Value
        End Set


    End Property

    ''' <summary>
    ''' This property follows the same Object pattern as Cantidad, and the two are stored
    ''' independently.
    ''' </summary>
    Public Property CantidadIngreso()
        Get
            CantidadIngreso = Me.gCantidadIngreso
        End Get
        Set(Value)
            Me.gCantidadIngreso = Value
        End Set


    End Property

    Public Property Comentario()
        Get
            Comentario = Me.gComentario
        End Get
        Set(Value)
            Me.gComentario = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is Object, unlike CostoBimoneda, which is String, so callers may get back a
    ''' number or a string depending on what was assigned.
    ''' </summary>
    Public Property Costo()
        Get
            Costo = Me.gCosto
        End Get
        Set(Value)
            Me.gCosto = Value
        End Set
    End Property

    ''' <summary>
    ''' Fecha and FechaEntrega are Object rather than Date, while FechaVigenciaLP below is typed
    ''' Date, so a value read from Fecha must be converted before any date arithmetic.
    ''' </summary>
    Public Property Fecha()
        Get
            Fecha = Me.gFecha
        End Get
        Set(Value)
            Me.gFecha = Value
        End Set
    End Property

    Property FechaEntrega()
        Get
            FechaEntrega = Me.gFechaEntrega
        End Get
        Set(Value)
            Me.gFechaEntrega = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is typed Date, so assigning a String converts it at the call site under Option
    ''' Strict Off, and text that cannot be read as a date raises an InvalidCastException there
    ''' rather than here.
    ''' </summary>
    Property FechaVigenciaLP() As Date
        Get
            FechaVigenciaLP = Me.gFechaVigenciaLp
        End Get
        Set(Value As Date)
            Me.gFechaVigenciaLp = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is Object like Precio and Total, and it is not combined with either of them in
    ''' this class's getters.
    ''' </summary>
    Public Property Impuesto()
        Get
            Impuesto = Me.gImpuesto
        End Get
        Set(Value)
            Me.gImpuesto = Value
        End Set
    End Property

    ''' <summary>
    ''' Linea and Secuencia are independent Long values, and neither setter checks ranges or
    ''' uniqueness.
    ''' </summary>
    Public Property Linea() As Long
        Get
            Linea = Me.gLinea
        End Get
        Set(Value As Long)
            Me.gLinea = Value
        End Set
    End Property

    Public Property Bodega() As String
        Get
            Bodega = Me.gBodega
        End Get
        Set(Value As String)
            Me.gBodega = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the unnumbered first member of the set continued by PorcentajeDr2 to PorcentajeDr5.
    ''' There is no PorcentajeDr1, so code that picks a member by number must map 1 to this
    ''' property.
    ''' </summary>
    Public Property PorcentajeDr() As String
        Get
            PorcentajeDr = Me.gPorcentajeDR
        End Get
        Set(value As String)
            Me.gPorcentajeDR = value
        End Set
    End Property


    ''' <summary>
    ''' This property has no access modifier, so it is Public by default like PorcentajeDr.
    ''' </summary>
    Property PorcentajeDr2() As String
        Get
            PorcentajeDr2 = Me.gPorcentajeDr2
        End Get
        Set(value As String)
            Me.gPorcentajeDr2 = value
        End Set
    End Property

    Property PorcentajeDr3() As String
        Get
            PorcentajeDr3 = Me.gPorcentajeDr3
        End Get
        Set(value As String)
            Me.gPorcentajeDr3 = value
        End Set
    End Property

    Property PorcentajeDr4() As String
        Get
            PorcentajeDr4 = Me.gPorcentajeDr4
        End Get
        Set(value As String)
            Me.gPorcentajeDr4 = value
        End Set
    End Property

    Property PorcentajeDr5() As String
        Get
            PorcentajeDr5 = Me.gPorcentajeDr5
        End Get
        Set(value As String)
            Me.gPorcentajeDr5 = value
        End Set
    End Property

    ''' <summary>
    ''' Precio is Object, while PrecioAjustado, PrecioIngreso, PrecioBimoneda and PrecioListaP are
    ''' String.
    ''' </summary>
    Public Property Precio()
        Get
            Precio = Me.gPrecio
        End Get
        Set(Value)
            Me.gPrecio = Value
        End Set
    End Property

    ''' <summary>
    ''' Each Precio variant is stored on its own, so setting one, for example PrecioAjustado = "95",
    ''' leaves Precio and the others unchanged.
    ''' </summary>
    Public Property PrecioAjustado() As String
        Get
            PrecioAjustado = Me.gPrecioAjustado
        End Get
        Set(Value As String)
            Me.gPrecioAjustado = Value
        End Set
    End Property

    Public Property PrecioIngreso() As String
        Get
            PrecioIngreso = Me.gPrecioIngreso
        End Get
        Set(Value As String)
            Me.gPrecioIngreso = Value
        End Set
    End Property

    Public Property PrecioBimoneda() As String
        Get
            PrecioBimoneda = Me.gPrecioBimoneda
        End Get
        Set(Value As String)
            Me.gPrecioBimoneda = Value
        End Set
    End Property

    Public Property PrecioListaP() As String
        Get
            PrecioListaP = Me.gPrecioListaP
        End Get
        Set(Value As String)
            Me.gPrecioListaP = Value
        End Set
    End Property

    Public Property Proceso() As String
        Get
            Proceso = Me.gProceso
        End Get
        Set(Value As String)
            Me.gProceso = Value
        End Set
    End Property

    ''' <summary>
    ''' Neto is stored as given and not computed here, so setting Cantidad to 3 and Precio to 10
    ''' leaves Neto at whatever was last assigned.
    ''' </summary>
    Public Property Neto() As String
        Get
            Neto = Me.gNeto
        End Get
        Set(Value As String)
            Me.gNeto = Value
        End Set
    End Property

    Public Property NetoIngreso() As String
        Get
            NetoIngreso = Me.gNetoIngreso
        End Get
        Set(Value As String)
            Me.gNetoIngreso = Value
        End Set
    End Property

    ''' <summary>
    ''' NetoBimoneda is independent of Neto and NetoIngreso, so all three must be set separately to
    ''' stay in step.
    ''' </summary>
    Public Property NetoBimoneda() As String
        Get
            NetoBimoneda = Me.gNetoBimoneda
        End Get
        Set(Value As String)
            Me.gNetoBimoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' This property has no As clause and is therefore Object, like CantidadIngreso.
    ''' </summary>
    Public Property UnidadIngreso()
        Get
            UnidadIngreso = Me.gUnidadIngreso
        End Get
        Set(Value)
            Me.gUnidadIngreso = Value
        End Set
    End Property

    ''' <summary>
    ''' Vigente is Object, so it returns whatever was assigned, whether True, "S" or Nothing, with
    ''' no coercion to Boolean here.
    ''' </summary>
    Public Property Vigente()
        Get
            Vigente = Me.gVigente
        End Get
        Set(Value)
            Me.gVigente = Value
        End Set
    End Property

    ''' <summary>
    ''' Secuencia is a separate field from SecuenciaKit, and neither property reads the other.
    ''' </summary>
    Public Property Secuencia() As Long
        Get
            Secuencia = Me.gSecuencia
        End Get
        Set(Value As Long)
            Me.gSecuencia = Value
        End Set
    End Property

    ''' <summary>
    ''' This property has no As clause, so Serie can hold any value, including Nothing.
    ''' </summary>
    Public Property Serie()
        Get
            Serie = Me.gSerie
        End Get
        Set(Value)
            Me.gSerie = Value
        End Set
    End Property

    ''' <summary>
    ''' SubTotal is Object while SubTotalIngreso and SubTotalBimoneda are String, and none of the
    ''' three is derived from quantity or price in these accessors.
    ''' </summary>
    Public Property SubTotal()
        Get
            SubTotal = Me.gSubTotal
        End Get
        Set(Value)
            Me.gSubTotal = Value
        End Set
    End Property

    Public Property SubTotalIngreso() As String
        Get
            SubTotalIngreso = Me.gSubTotalIngreso
        End Get
        Set(Value As String)
            Me.gSubTotalIngreso = Value
        End Set
    End Property

    ''' <summary>
    ''' The field is spelled gSubtotalBimoneda, with a lowercase t, but VB identifiers are
    ''' case-insensitive, so this refers to the same name as any gSubTotalBimoneda spelling.
    ''' </summary>
    Public Property SubTotalBimoneda() As String
        Get
            SubTotalBimoneda = Me.gSubtotalBimoneda
        End Get
        Set(Value As String)
            Me.gSubtotalBimoneda = Value
        End Set
    End Property


    ''' <summary>
    ''' Tag and TipoDocto are plain String pass-throughs with no checks on content.
    ''' </summary>
    Public Property Tag() As String
        Get
            Tag = Me.gTag
        End Get
        Set(Value As String)
            Me.gTag = Value
        End Set
    End Property

    Public Property TipoDocto() As String
        Get
            TipoDocto = Me.gTipoDocto
        End Get
        Set(Value As String)
            Me.gTipoDocto = Value
        End Set
    End Property

    ''' <summary>
    ''' Total is stored as given, so it is not summed from SubTotal and Impuesto when read.
    ''' </summary>
    Public Property Total()
        Get
            Total = Me.gTotal
        End Get
        Set(Value)
            Me.gTotal = Value
        End Set
    End Property

    ''' <summary>
    ''' TotalIngreso is Object and independent of Total and TotalBimoneda.
    ''' </summary>
    Public Property TotalIngreso()
        Get
            TotalIngreso = Me.gTotalIngreso
        End Get
        Set(Value)
            Me.gTotalIngreso = Value
        End Set
    End Property

    ''' <summary>
    ''' This property has no access modifier, so it is Public by default, and it is Object like
    ''' Total.
    ''' </summary>
    Property TotalBimoneda()
        Get
            TotalBimoneda = Me.gTotalBimoneda
        End Get
        Set(Value)
            Me.gTotalBimoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' Ubicacion and Ubicacion2 are two independent String fields, and setting one does not copy
    ''' into the other.
    ''' </summary>
    Public Property Ubicacion() As String
        Get
            Ubicacion = Me.gUbicacion
        End Get
        Set(Value As String)
            Me.gUbicacion = Value
        End Set
    End Property

    Public Property Ubicacion2() As String
        Get
            Ubicacion2 = Me.gUbicacion2
        End Get
        Set(Value As String)
            Me.gUbicacion2 = Value
        End Set
    End Property


    ''' <summary>
    ''' FactorInventario is Long, so a fractional argument is rounded by VB's conversion to the
    ''' nearest even integer on a tie: 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Property FactorInventario() As Long
        Get
            FactorInventario = Me.gFactorInventario
        End Get
        Set(Value As Long)
            Me.gFactorInventario = Value
        End Set
    End Property

    ''' <summary>
    ''' This property has no setter, so callers can only read it. It reports whatever value the
    ''' class stores in gRecordFound.
    ''' </summary>
    Public ReadOnly Property RecordFound() As Boolean
        Get
            RecordFound = Me.gRecordFound
        End Get
    End Property

#End Region

End Class
