' Declares interfaces for point-of-sale parameters: a general one holding the company, a
' SqlConnection, and the collections and a table of fiscal-printer payment forms, plus a per-item
' interface for those forms.
Imports System.Data
Imports System.Data.SqlClient
Public Class elvavelParamGeneralesPuntoventasCE
	Public Interface IParamGeneralPOS
		Property Empresa() As String
		Property ConexionGL() As SqlConnection

		Property ImpresoraFiscalCondpago() As Collection
		Property DtGrFormaPagoImp() As DataTable
		Property DelImpFormaPago() As Collection
	End Interface

	Public Interface IParamCondpagoIF
		Property Formapago() As String
		Property Descripcion() As String
		Property CodAsignado() As Double
		Property Efectivo() As Boolean
		Property CondPagoFiscal() As Boolean
		Property Nuevo() As Boolean
		''' <summary>
		''' The Save_ members mirror the editable fields, but Save_CodAsignado is a String while
		''' CodAsignado is a Double, so comparing the two needs a conversion.
		''' </summary>
		Property Save_FormaPago() As String
		Property Save_Descripcion() As String
		Property Save_CodAsignado() As String
		Property Save_Efectivo() As Boolean
		Property Save_CondPagoFiscal() As Boolean
		Property Save_BNuevo() As Boolean
	End Interface

End Class
