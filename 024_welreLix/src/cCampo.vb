' Describes one column or expression of a SQL template: its name, type name, key flags, length,
' evaluation text and grouping settings. SetProps fills the basic flags. Prepare then hands the
' SQL text to the template parent object, which fills the table collection and returns the
' processed text that GetDatoSql exposes. SetParent links the field to a cTable so that the
' default NombreCualif property can build a qualified name.
Option Explicit On
Public Class cCampo
    Public Nombre As String
    Public NombreTipo As String
    ''' <summary>
    ''' Owning table; while it is Nothing, NombreCualif returns an empty string.
    ''' </summary>
    Private _oParent As cTable = Nothing
    ''' <summary>
    ''' Declared as Object, so GetCollTablas is resolved at run time on whatever template object is
    ''' passed in.
    ''' </summary>
    Private _oSqlTemplateParent As Object = Nothing
    Private _oTablas As Collection
    Private _bEnLlave As Boolean = False
    Private _bEnLlaveLocal As Boolean = False
    Private _bEsAdicional As Boolean = False
    Private _DatoSql As String = ""
    Private _Valor = Nothing
    Private _DefTipo As String = ""
    Private _Largo As Integer
    Private _IdInterno As Integer = 0
    Private _sEval As String = ""
    Private _OrdenAgrupa As String = ""
    Private _OperAgrupa As String = ""
    Private _bIsVirtual As Boolean = False 'Indica que no está asociado a una tabla
    Public ReadOnly Property EnLlave() As Boolean
        Get
            Return _bEnLlave
        End Get
    End Property
    Public ReadOnly Property EnLlaveLocal() As Boolean
        Get
            Return _bEnLlaveLocal
        End Get
    End Property
    Public ReadOnly Property EsAdicional() As Boolean
        Get
            Return _bEsAdicional
        End Get
    End Property
    ''' <summary>
    ''' True only for key fields not flagged as local keys, that is EnLlave True and EnLlaveLocal
    ''' False.
    ''' </summary>
    Public ReadOnly Property EnLlaveForanea() As Boolean
        Get
            Return _bEnLlave And Not _bEnLlaveLocal
        End Get
    End Property
    ''' <summary>
    ''' Retorna el tipo definido para el campo
    ''' </summary>
    Public ReadOnly Property DefTipo() As String
        Get
            Return _DefTipo
        End Get
    End Property
    Public Property OrdenAgrupa() As String
        Get
            Return _OrdenAgrupa
        End Get
        Set(ByVal Value As String)
            _OrdenAgrupa = Value
        End Set
    End Property
    Public Property OperAgrupa() As String
        Get
            Return _OperAgrupa
        End Get
        Set(ByVal Value As String)
            _OperAgrupa = Value
        End Set
    End Property
    ''' <summary>
    ''' Retorna Este campo de la tabla Padre
    ''' </summary>
    Default Public ReadOnly Property NombreCualif(ByVal sNombreCualific As String) As String
        Get
            ' An empty qualifier falls back to the parent table's Nombre. With parent CLIENTES and
            ' Nombre ID, "" gives CLIENTES.ID and "c" gives c.ID.
            If _oParent IsNot Nothing Then
                Return IIf(sNombreCualific.Length = 0, _oParent.Nombre, sNombreCualific) & "." & Nombre
            Else
                Return ""
            End If
        End Get
    End Property
Public ReadOnly Property GetTablas() As Collection
    Get
        Return _oTablas
    End Get
End Property
Public ReadOnly Property GetDatoSql() As String
    Get
        Return _DatoSql
    End Get
End Property
Public Property Largo() As Integer
    Get
        Return _Largo
    End Get
    Set(ByVal Value As Integer)
        _Largo = Value
    End Set
End Property
Public Property IsVirtual() As Boolean
    Get
        Return _bIsVirtual
    End Get
    Set(ByVal Value As Boolean)
        _bIsVirtual = Value
    End Set
End Property
Public ReadOnly Property Eval() As String
    Get
        Return _sEval
    End Get
End Property
    Public ReadOnly Property IdInterno() As Integer
        Get
            Return _IdInterno
        End Get
    End Property
    ''' <summary>
    ''' Asigna las propiedades basicas del campo (básicamente utilizado por la
    ''' tabla en el reader)
    ''' </summary>
Public Sub SetProps(ByVal sNombre As String, Optional ByVal EnLlave As Boolean = False, Optional ByVal sNombreTipo As String = "", Optional ByVal EnLlaveLocal As Boolean = False, Optional ByVal oSqlTemplateParent As Object = Nothing, Optional ByVal bEsAdicional As Boolean = False, Optional ByVal blnIsVirtual As Boolean = False, Optional ByVal iLargo As Integer = 0, Optional ByVal strEval As String = "", Optional ByVal iIdInterno As Integer = 0)
    ' Overwrites the name, flags, length, evaluation text and internal id on every call; _DatoSql,
    ' _DefTipo and the parent table are left untouched.
    Nombre = sNombre
    NombreTipo = sNombreTipo
    _bEnLlave = EnLlave
    _bEnLlaveLocal = EnLlaveLocal
    _bIsVirtual = blnIsVirtual
    _bEsAdicional = bEsAdicional
    _oSqlTemplateParent = oSqlTemplateParent
    ' An omitted or empty type name becomes "String".
    If NombreTipo.Length = 0 Then
        NombreTipo = "String"
    End If
    _Largo = iLargo
    _sEval = strEval
    _IdInterno = iIdInterno
End Sub
Public Sub SetDefTipo(ByVal sDefTipo As String)
    ' Unlike Prepare, an empty sDefTipo here keeps the current _DefTipo.
    If sDefTipo.Length > 0 Then
        _DefTipo = sDefTipo
    End If
End Sub
Public Sub SetEsAdicional(ByVal bEsAdicional As Boolean)
    _bEsAdicional = bEsAdicional
End Sub
Public Function Prepare(Optional ByVal sDatoSql As String = "", Optional ByVal sNombre As String = "", Optional ByVal oSqlTemplateParent As Object = Nothing, Optional ByVal sDefTipo As String = "") As Boolean
    Dim bRet As Boolean = True
    Dim sDatoSqlRes As String
    ' The name, SQL text and template parent are only replaced when supplied, but _DefTipo is
    ' always overwritten, even with an empty string.
    If sNombre.Length > 0 Then
        Nombre = sNombre
    End If
    If sDatoSql.Length > 0 Then
        _DatoSql = sDatoSql
    End If
    If Not oSqlTemplateParent Is Nothing Then _oSqlTemplateParent = oSqlTemplateParent
    _DefTipo = sDefTipo
    sDatoSqlRes = ""
    ' The boolean result of GetCollTablas becomes Prepare's result; without a template parent
    ' Prepare returns True.
    If _oSqlTemplateParent IsNot Nothing Then
        'El SqlTemplate Padre se encarga de obtener las tablas del DatoSql y tratarlas
        bRet = _oSqlTemplateParent.GetCollTablas(_DatoSql, _oTablas, sDatoSqlRes)
    End If
    ' _DatoSql is replaced by sDatoSqlRes, so with no template parent the SQL text ends up empty.
    _DatoSql = sDatoSqlRes
    Return bRet
End Function
''' <summary>
''' Sets the SQL text directly and skips the template processing done by Prepare; an empty sDatoSql
''' clears it.
''' </summary>
Public Sub SetPropsDestino(ByVal sDatoSql As String, Optional ByVal sNombre As String = "")
    If sNombre.Length > 0 Then
        Nombre = sNombre
    End If
    _DatoSql = sDatoSql
End Sub
Public Sub SetParent(ByVal oParent As cTable)
    _oParent = oParent
End Sub
End Class
