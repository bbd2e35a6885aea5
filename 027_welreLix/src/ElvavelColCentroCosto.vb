' Holds a code and a description as a small value object that satisfies the IGeneral interface,
' keeping both values as text.
Option Explicit On
Imports elvavelParamGeneralesComercialCE.IGeneral

Public Class ElvavelColCentroCosto 
	Implements elvavelParamGeneralesComercialCE.IGeneral

    Private pcodigo As String
    Private pDescripcion As String


    Public Property Codigo() As String Implements elvavelParamGeneralesComercialCE.IGeneral.Codigo
        Get
            Return pcodigo
        End Get
        Set(ByVal Value As String)
            pcodigo = Value
        End Set
    End Property


    Public Property Descripcion() As Object Implements elvavelParamGeneralesComercialCE.IGeneral.Descripcion
        Get
            Return pDescripcion
        End Get
        Set(ByVal Value As Object)
            ' The interface types Descripcion as Object, but it is stored as a String, so an
            ' assigned value is converted to text here and the getter returns only a String or
            ' Nothing.
            pDescripcion = Value
        End Set
    End Property
End Class
