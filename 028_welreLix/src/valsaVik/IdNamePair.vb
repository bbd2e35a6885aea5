' Two small holder classes pair an untyped identifier with a text. ToString returns only the text,
' so anything that displays the object through ToString shows the name or description while the
' identifier travels with it. cCodDesc adds a third untyped Valor slot.
Namespace valsaVik
    Public Class IdNamePair
        Private _Id As Object
        Private _Nombre As String

        Public Property Id() As Object
            Get
                Return _Id
            End Get
            Set(ByVal Value As Object)
                _Id = Value
            End Set
        End Property
        ''' <summary>
        ''' Nombre is typed Object, but the setter stores CStr(Value), so assigning 5 stores "5" and
        ''' the getter always hands back a String.
        ''' </summary>
        Public Property Nombre() As Object
            Get
                Return _Nombre
            End Get
            Set(ByVal Value As Object)
                _Nombre = CStr(Value)
            End Set
        End Property
        Sub New(ByVal IId As Object, ByVal TNombre As String)
            _Id = IId
            _Nombre = TNombre
        End Sub
        Public Overrides Function ToString() As String
            Return _Nombre
        End Function
    End Class
    Public Class cCodDesc
        Private _Codigo As Object
        Private _Desc As String
        Private _Valor As Object

        Public Property Codigo() As Object
            Get
                Return _Codigo
            End Get
            Set(ByVal Value As Object)
                _Codigo = Value
            End Set
        End Property
        Public Property Descripcion() As String
            Get
                Return _Desc
            End Get
            Set(ByVal Value As String)
                _Desc = Value
            End Set
        End Property
        Public Property Valor() As Object
            Get
                Return _Valor
            End Get
            Set(ByVal Value As Object)
                _Valor = Value
            End Set
        End Property

        ''' <summary>
        ''' Valor is optional and stays Nothing when omitted.
        ''' </summary>
        Sub New(ByVal IId As Object, ByVal sDesc As String, Optional ByVal Valor As Object = Nothing)
            _Codigo = IId
            _Desc = sDesc
            _Valor = Valor
        End Sub
        Public Overrides Function ToString() As String
            Return _Desc
        End Function
    End Class
End Namespace
