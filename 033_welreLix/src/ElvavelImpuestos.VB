Option Explicit On
Option Strict On
Public Class ElvavelImpuestos
    Implements brimeMex.brimeMex.IImpuestos
    Private pidx As Integer
    Private pidlp As Long
    Private pFijo As Double
    Private pTasa As Double
    Private pFijoAcum As Double
    Private pTasaAcum As Double
    Private pFijoLP As Double
    Private pMonedaLP As String

    Public Property Fijo() As Double Implements brimeMex.brimeMex.IImpuestos.Fijo
        Get
            Return pFijo
        End Get
        Set(ByVal value As Double)
            pFijo = value
        End Set
    End Property
    Public Property FijoAcum() As Double Implements brimeMex.brimeMex.IImpuestos.FijoAcum
        Get
            Return pFijoAcum
        End Get
        Set(ByVal value As Double)
            pFijoAcum = value
        End Set
    End Property
    Public Property FijoLP() As Double Implements brimeMex.brimeMex.IImpuestos.FijoLP
        Get
            Return pFijoLP
        End Get
        Set(ByVal value As Double)
            pFijoLP = value
        End Set
    End Property
    Public Property idlp() As Long Implements brimeMex.brimeMex.IImpuestos.idlp
        Get
            Return pidlp
        End Get
        Set(ByVal value As Long)
            pidlp = value
        End Set
    End Property
    Public Property idx() As Integer Implements brimeMex.brimeMex.IImpuestos.idx
        Get
            Return pidx
        End Get
        Set(ByVal value As Integer)
            pidx = value
        End Set
    End Property
    Public Property MonedaLP() As String Implements brimeMex.brimeMex.IImpuestos.MonedaLP
        Get
            Return pMonedaLP
        End Get
        Set(ByVal value As String)
            pMonedaLP = value
        End Set
    End Property
    Public Property Tasa() As Double Implements brimeMex.brimeMex.IImpuestos.Tasa
        Get
            Return pTasa
        End Get
        Set(ByVal value As Double)
            pTasa = value
        End Set
    End Property
    Public Property TasaAcum() As Double Implements brimeMex.brimeMex.IImpuestos.TasaAcum
        Get
            Return pTasaAcum
        End Get
        Set(ByVal value As Double)
            pTasaAcum = value
        End Set
    End Property

End Class
