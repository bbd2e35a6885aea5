' Holds the settings and filter values that a caller fills in and then hands on through the
' ArchivoRepI interface: connection and application data, numeric decimal and format settings,
' Boolean flags, six Tabla strings, and three start/end ranges (Producto, Fecha, Bodega). Most
' properties just store and return a private field. Only the six range endpoints check their value
' on Set. When a start would come after its end, the setter shows a MsgBox titled with
' StrAplicacion and keeps the previous value. Each endpoint is checked against its partner's
' current value, so the order in which a caller assigns the two ends of a range matters.
Imports ArchivoRepI.ArchivoRep

Public Class ArchivoRepBE
    Implements ArchivoRepI.ArchivoRep.ArchivoRepI

    'Propiedades de Datos Usuario
    Public Property Empresa As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Empresa
        Get
            Return gEmpresa
        End Get
        Set(ByVal Value As String)
            gEmpresa = Value
        End Set
    End Property
    Private gEmpresa As String
    Public Property StrConexion As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.StrConexion
        Get
            Return gStrConexion
        End Get
        Set(ByVal Value As String)
            gStrConexion = Value
        End Set
    End Property
    Private gStrConexion As String
    ''' <summary>
    ''' Stored with no range check, so zero or negative values pass through unchanged.
    ''' </summary>
    Public Property TimeOut As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.TimeOut
        Get
            Return gTimeOut
        End Get
        Set(ByVal Value As Integer)
            gTimeOut = Value
        End Set
    End Property
    Private gTimeOut As Integer
    Public Property StrAplicacion As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.StrAplicacion
        Get
            Return gStrAplicacion
        End Get
        Set(ByVal Value As String)
            gStrAplicacion = Value
        End Set
    End Property
    Private gStrAplicacion As String
    Public Property SysDateSql As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDateSql
        Get
            Return gSysDateSql
        End Get
        Set(ByVal Value As String)
            gSysDateSql = Value
        End Set
    End Property
    Private gSysDateSql As String
    Public Property TipoBD As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.TipoBD
        Get
            Return gTipoBD
        End Get
        Set(ByVal Value As String)
            gTipoBD = Value
        End Set
    End Property
    Private gTipoBD As String
    ''' <summary>
    ''' Plain Date storage; unlike FechaIni and FechaFin, it is not compared with anything here.
    ''' </summary>
    Public Property SysDate As Date Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDate
        Get
            Return gSysDate
        End Get
        Set(ByVal Value As Date)
            gSysDate = Value
        End Set
    End Property
    Private gSysDate As Date
    Public Property CosteoBodega As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.CosteoBodega
        Get
            Return gCosteoBodega
        End Get
        Set(ByVal Value As String)
            gCosteoBodega = Value
        End Set
    End Property
    Private gCosteoBodega As String
    Public Property SysMoneda As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysMoneda
        Get
            Return gSysMoneda
        End Get
        Set(ByVal Value As String)
            gSysMoneda = Value
        End Set
    End Property
    Private gSysMoneda As String
    ''' <summary>
    ''' The SysDecimales and SysFormatNum properties that follow are plain storage; nothing here
    ''' checks that a format string agrees with its decimal count.
    ''' </summary>
    Public Property SysDecimalesBP As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDecimalesBP
        Get
            Return gSysDecimalesBP
        End Get
        Set(ByVal Value As Integer)
            gSysDecimalesBP = Value
        End Set
    End Property
    Private gSysDecimalesBP As Integer
    Public Property SysDecimalesI As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDecimalesI
        Get
            Return gSysDecimalesI
        End Get
        Set(ByVal Value As Integer)
            gSysDecimalesI = Value
        End Set
    End Property
    Private gSysDecimalesI As Integer
    Public Property SysDecimalesIP As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDecimalesIP
        Get
            Return gSysDecimalesIP
        End Get
        Set(ByVal Value As Integer)
            gSysDecimalesIP = Value
        End Set
    End Property
    Private gSysDecimalesIP As Integer
    Public Property SysFormatNumI As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysFormatNumI
        Get
            Return gSysFormatNumI
        End Get
        Set(ByVal Value As String)
            gSysFormatNumI = Value
        End Set
    End Property
    Private gSysFormatNumI As String
    Public Property SysFormatNumIP As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysFormatNumIP
        Get
            Return gSysFormatNumIP
        End Get
        Set(ByVal Value As String)
            gSysFormatNumIP = Value
        End Set
    End Property
    Private gSysFormatNumIP As String
    Public Property SysFormatNumB As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysFormatNumB
        Get
            Return gSysFormatNumB
        End Get
        Set(ByVal Value As String)
            gSysFormatNumB = Value
        End Set
    End Property
    Private gSysFormatNumB As String
    Public Property SysDecimalesB As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDecimalesB
        Get
            Return gSysDecimalesB
        End Get
        Set(ByVal Value As Integer)
            gSysDecimalesB = Value
        End Set
    End Property
    Private gSysDecimalesB As Integer
    Public Property SysDecimalesC As Integer Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysDecimalesC
        Get
            Return gSysDecimalesC
        End Get
        Set(ByVal Value As Integer)
            gSysDecimalesC = Value
        End Set
    End Property
    Private gSysDecimalesC As Integer
    ''' <summary>
    ''' Stored as given, with no bounds check.
    ''' </summary>
    Public Property SysAjusteMax As Double Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysAjusteMax
        Get
            Return gSysAjusteMax
        End Get
        Set(ByVal Value As Double)
            gSysAjusteMax = Value
        End Set
    End Property
    Private gSysAjusteMax As Double
    Public Property SysFormatNumC As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.SysFormatNumC
        Get
            Return gSysFormatNumC
        End Get
        Set(ByVal Value As String)
            gSysFormatNumC = Value
        End Set
    End Property
    Private gSysFormatNumC As String

    Public Property Path As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Path
        Get
            Return gPath
        End Get
        Set(ByVal Value As String)
            gPath = Value
        End Set
    End Property
    Private gPath As String
    Public Property Formato As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Formato
        Get
            Return gFormato
        End Get
        Set(ByVal Value As String)
            gFormato = Value
        End Set
    End Property
    Private gFormato As String
    ''' <summary>
    ''' Setting this property can be refused. A refused value leaves the old one in place and raises
    ''' no exception, so a caller can only detect it by reading the property back.
    ''' </summary>
    Public Property ProductoIni As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.ProductoIni
        Get
            Return gProductoIni
        End Get
        Set(ByVal Value As String)
            ' Accepts the value when it does not sort after the current ProductoFin, or when
            ' ProductoFin is empty or Nothing (VB string comparison and Len treat Nothing as "").
            ' Example: with ProductoFin = "B100", assigning "C200" fails because "B100" >= "C200"
            ' is False and Len("B100") is 4, so the message is shown.
            If ProductoFin >= Value Or Len(ProductoFin) = 0 Then
                ' Truncation to 40 characters happens after the comparison, so the order check
                ' uses the full, untruncated value.
                Value = Left(Value, 40)
            Else
                MsgBox("Producto Inicial debe ser menor a Producto Final", MsgBoxStyle.Exclamation, StrAplicacion)
                ' Leaves gProductoIni unchanged; the MsgBox is modal, so this setter blocks until
                ' the user dismisses it.
                Exit Property
            End If
            gProductoIni = Value
        End Set
    End Property
    Private gProductoIni As String
    Public Property ProductoFin As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.ProductoFin
        Get
            Return gProductoFin
        End Get
        Set(ByVal Value As String)
            ' An empty Value is always accepted, which lets a caller clear the end of the range.
            ' An unset ProductoIni compares as "", so any end passes. To move a range upward,
            ' assign the end first. With "A".."C" stored, setting ProductoIni = "D" fails against
            ' "C". Setting ProductoFin = "F" first passes against "A", and then "D" passes against
            ' "F".
            If ProductoIni <= Value Or Len(Value) = 0 Then
                Value = Left(Value, 40)
            Else
                MsgBox("Producto Final debe ser mayor a Producto Inicial", MsgBoxStyle.Exclamation, StrAplicacion)
                ' Rejected values are discarded and gProductoFin keeps its previous content.
                Exit Property
            End If
            gProductoFin = Value
        End Set
    End Property
    Private gProductoFin As String
    Public Property FechaIni As Date Implements ArchivoRepI.ArchivoRep.ArchivoRepI.FechaIni
        Get
            Return gFechaIni
        End Get
        Set(ByVal Value As Date)
            ' A new instance holds Date.MinValue in FechaFin, so assigning any later FechaIni
            ' before FechaFin is rejected with this message. FechaFin must be set first. Equal
            ' dates pass, and the comparison includes the time part.
            If FechaFin < Value Then
                MsgBox("Fecha inicial debe ser menor a Fecha Final", MsgBoxStyle.Exclamation, StrAplicacion)
                Exit Property
            End If
            gFechaIni = Value
        End Set
    End Property
    Private gFechaIni As Date
    Public Property FechaFin As Date Implements ArchivoRepI.ArchivoRep.ArchivoRepI.FechaFin
        Get
            Return gFechaFin
        End Get
        Set(ByVal Value As Date)
            ' FechaIni defaults to Date.MinValue, so on a new instance any FechaFin is accepted. A
            ' later FechaFin can only be refused once FechaIni holds a real date greater than it.
            If FechaIni > Value Then
                MsgBox("Fecha Final debe ser mayor a Fecha Inicio", MsgBoxStyle.Exclamation, StrAplicacion)
                Exit Property
            End If
            ' Only reached when the range stays ordered; equal start and end dates are allowed.
            gFechaFin = Value
        End Set
    End Property
    Private gFechaFin As Date
    ''' <summary>
    ''' Follows the same rules as ProductoIni: it is checked against BodegaFin, passes when
    ''' BodegaFin is empty, and is truncated to 40 characters after the check.
    ''' </summary>
    Public Property BodegaIni As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.BodegaIni
        Get
            Return gBodegaIni
        End Get
        Set(ByVal Value As String)
            ' Example: with BodegaFin = "02", assigning "05" fails ("02" >= "05" is False and
            ' BodegaFin is not empty). Assigning "01" is accepted and stored.
            If BodegaFin >= Value Or Len(BodegaFin) = 0 Then
                Value = Left(Value, 40)
            Else
                MsgBox("Bodega Inicial debe ser menor a Bodega Final", MsgBoxStyle.Exclamation, StrAplicacion)
                Exit Property
            End If
            gBodegaIni = Value
        End Set
    End Property
    Private gBodegaIni As String
    Public Property BodegaFin As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.BodegaFin
        Get
            Return gBodegaFin
        End Get
        Set(ByVal Value As String)
            ' An empty Value always passes, and an unset BodegaIni compares as "". When raising
            ' both ends of the range, assign BodegaFin before BodegaIni.
            If BodegaIni <= Value Or Len(Value) = 0 Then
                Value = Left(Value, 40)
            Else
                MsgBox("Bodega Final debe ser mayor a Bodega Inicial", MsgBoxStyle.Exclamation, StrAplicacion)
                ' Rejected values are dropped without an exception, so gBodegaFin keeps its
                ' previous content.
                Exit Property
            End If
            gBodegaFin = Value
        End Set
    End Property
    Private gBodegaFin As String
    ''' <summary>
    ''' The three Boolean flags below are plain storage and start as False until assigned.
    ''' </summary>
    Public Property ProdMovto As Boolean Implements ArchivoRepI.ArchivoRep.ArchivoRepI.ProdMovto
        Get
            Return gProdMovto
        End Get
        Set(ByVal Value As Boolean)
            gProdMovto = Value
        End Set
    End Property
    Private gProdMovto As Boolean
    Public Property ProdStock As Boolean Implements ArchivoRepI.ArchivoRep.ArchivoRepI.ProdStock
        Get
            Return gProdStock
        End Get
        Set(ByVal Value As Boolean)
            gProdStock = Value
        End Set
    End Property
    Private gProdStock As Boolean
    Public Property BodegaCons As Boolean Implements ArchivoRepI.ArchivoRep.ArchivoRepI.BodegaCons
        Get
            Return gBodegaCons
        End Get
        Set(ByVal Value As Boolean)
            gBodegaCons = Value
        End Set
    End Property
    Private gBodegaCons As Boolean


    ''' <summary>
    ''' The six Tabla properties are plain string storage with no validation, and they return
    ''' Nothing until assigned.
    ''' </summary>
    Public Property Tabla1_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla1_Peru
        Get
            Return gTabla1_Peru
        End Get
        Set(ByVal value As String)
            gTabla1_Peru = value
        End Set
    End Property
    Private gTabla1_Peru As String

    Public Property Tabla2_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla2_Peru
        Get
            Return gTabla2_Peru
        End Get
        Set(ByVal value As String)
            gTabla2_Peru = value
        End Set
    End Property
    Private gTabla2_Peru As String

    Public Property Tabla3_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla3_Peru
        Get
            Return gTabla3_Peru
        End Get
        Set(ByVal value As String)
            gTabla3_Peru = value
        End Set
    End Property
    Private gTabla3_Peru As String

    Public Property Tabla4_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla4_Peru
        Get
            Return gTabla4_Peru
        End Get
        Set(ByVal value As String)
            gTabla4_Peru = value
        End Set
    End Property
    Private gTabla4_Peru As String

    Public Property Tabla5_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla5_Peru
        Get
            Return gTabla5_Peru
        End Get
        Set(ByVal value As String)
            gTabla5_Peru = value
        End Set
    End Property
    Private gTabla5_Peru As String

    Public Property Tabla6_Peru As String Implements ArchivoRepI.ArchivoRep.ArchivoRepI.Tabla6_Peru
        Get
            Return gTabla6_Peru
        End Get
        Set(ByVal value As String)
            gTabla6_Peru = value
        End Set
    End Property
    Private gTabla6_Peru As String
End Class
