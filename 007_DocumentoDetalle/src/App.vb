''' <summary>
''' Holds a path string; the constructor and the Path property accept any object and store it
''' through CStr.
''' </summary>
Public Class App
    Private _Path As String
    Public Property Path() As Object
        Get
            Return _Path
        End Get
        Set(ByVal value As Object)
            _Path = CStr(value)
        End Set
    End Property
    Public Sub New(ByVal tPath As Object)
        _Path = CStr(tPath)
    End Sub
End Class
