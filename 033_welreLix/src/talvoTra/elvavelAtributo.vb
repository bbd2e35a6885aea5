' Holds a company, a document type and a sequence number, with the number stored as text so that
' an empty value stands for "not set".
Imports System.Data.SqlClient
Imports brimeMex

Namespace talvoTra
Public Class elvavelAtributo
    Private pEmpresa As String = ""
    Private pTipodocto As String = ""
    Private pCorrelativo As String = ""

    Public Property Empresa() As String
        Get
            Return pEmpresa
        End Get
        Set(ByVal Value As String)
            pEmpresa = Value
        End Set
    End Property

    Public Property Tipodocto() As String
        Get
            Return pTipodocto
        End Get
        Set(ByVal Value As String)
            pTipodocto = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for the empty text and otherwise converts the stored text to Int64. The
    ''' setter stores the number as text, so 15 is stored as "15" and read back as 15.
    ''' </summary>
    Public Property Correlativo() As Int64
        Get
            If pCorrelativo = "" Then Return 0
            Return pCorrelativo
        End Get
        Set(ByVal Value As Int64)
            pCorrelativo = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets all three backing fields to "", so Correlativo then reads as 0.
    ''' </summary>
    Public Function Clear() As Boolean
        With Me
            .pEmpresa = ""
            .pTipodocto = ""
            .pCorrelativo = ""
        End With
    End Function

End Class
End Namespace
