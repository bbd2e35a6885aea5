Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    ''' <summary>
    ''' Every file here adds to the partial class brimeMex, so this interface's full name is
    ''' brimeMex.brimeMex.IAperturaCaja.
    ''' </summary>
    Public Interface IAperturaCaja
        ''' <summary>
        ''' A VB Collection is one-based, compares string keys case-insensitively and returns items
        ''' as Object.
        ''' </summary>
        Property BDCajaPos As Collection
        Property Empresa As String
        Property StrConexion As String
        Property ConexionGL As SqlConnection
        Property CodImpFiscalRI As String
        Property SerieIFiscalRI As String
        Property Usuario As String
    End Interface
End Class
