' Pairs an identifier or code of any type with a display text, in two classes that work the same
' way. Each ToString returns only the text, so list controls can show the text while the
' identifier travels with the item.
Namespace CylaLia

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
    ''' The property is exposed as Object but backed by a String field, so any value assigned here
    ''' is converted to text when it is stored.
    ''' </summary>
    Public Property Nombre() As Object
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As Object)
            _Nombre = Value
        End Set
    End Property

    Sub New(ByVal IId As Object, ByVal TNombre As String)
        _Id = IId
        _Nombre = TNombre
    End Sub

    ''' <summary>
    ''' A WinForms list or combo box without a DisplayMember shows items by ToString, so it displays
    ''' the name.
    ''' </summary>
    Overrides Function ToString() As String
        Return _Nombre
    End Function

End Class

Public Class cCodDesc
    Private _Codigo As Object
    Private _Desc As String
    Public Property Codigo() As Object
        Get
            Return _Codigo
        End Get
        Set(ByVal Value As Object)
            _Codigo = Value
        End Set
    End Property

    Public Property Descripcion() As Object
        Get
            Return _Desc
        End Get
        Set(ByVal Value As Object)
            _Desc = Value
        End Set
    End Property

    Sub New(ByVal IId As Object, ByVal sDesc As String)
        _Codigo = IId
        _Desc = sDesc
    End Sub

    Overrides Function ToString() As String
        Return _Desc
    End Function

End Class


End Namespace
