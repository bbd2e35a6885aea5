Imports elvavelParamGeneralesPuntoventasCE
Imports elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF


Imports System.Data.SqlClient

''' <summary>
''' Payment method assigned to a fiscal printer. Each current value has a separate Save_
''' counterpart, and setting one never changes the other.
''' </summary>
Public Class elvavelFormaPagoIF
    Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF

    ''' <summary>
    ''' Current values; pCodAsignado is the only numeric field, the rest are text or flags.
    ''' </summary>
    Private pFormapago As String
    Private pDescripcion As String
    Private pCodAsignado As Double
    Private pEfectivo As Boolean
    Private pCondPagoFiscal As Boolean
    Private pNuevo As Boolean
    ''' <summary>
    ''' Save_ counterparts; pSave_CodAsignado, pSave_Efectivo and pSave_CondPagoFiscal are String
    ''' fields, even though the Save_Efectivo and Save_CondPagoFiscal properties are Boolean.
    ''' </summary>
    Private pSave_FormaPago As String
    Private pSave_Descripcion As String
    Private pSave_CodAsignado As String
    Private pSave_Efectivo As String
    Private pSave_CondPagoFiscal As String
    Private pSave_BNuevo As Boolean

    ''' <summary>
    ''' Created with each instance and public. The CodAsignado setter and every text setter convert
    ''' through it, so replacing it changes how all of them store their values.
    ''' </summary>
    Public FunGeneral As New ElvavelGeneral
    ''' <summary>
    ''' Scratch slot shared by all converting setters. Each call to Text2Vb overwrites it, and the
    ''' setter copies it out at once, so it only ever holds the latest conversion.
    ''' </summary>
    Private varValue As Object


    Public Property CodAsignado() As Double Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.CodAsignado
        Get
            Return pCodAsignado
        End Get
        Set(ByVal value As Double)
            ' The Double goes through Text2Vb as text and comes back as Object; if that result
            ' cannot convert to Double, this assignment throws InvalidCastException.
            FunGeneral.Text2Vb(CStr(value), 8, varValue, 20)
            pCodAsignado = varValue
        End Set
    End Property


    Public Property CondPagoFiscal() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.CondPagoFiscal
        Get
            Return pCondPagoFiscal
        End Get
        Set(ByVal value As Boolean)
            ' Flag setters skip Text2Vb and store the value exactly as given.
            pCondPagoFiscal = value
        End Set
    End Property


    Public Property Descripcion() As String Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Descripcion
        Get
            Return pDescripcion
        End Get
        Set(ByVal value As String)
            ' Each text setter stores the Text2Vb output left in varValue, not the raw value,
            ' passing 8 and a per-field number: 75 here, 30 for Formapago, 20 for
            ' Save_CodAsignado.
            FunGeneral.Text2Vb(value, 8, varValue, 75)
            pDescripcion = varValue
        End Set
    End Property


    Public Property Efectivo() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Efectivo
        Get
            Return pEfectivo
        End Get
        Set(ByVal value As Boolean)
            pEfectivo = value
        End Set
    End Property


    Public Property Formapago() As String Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Formapago
        Get
            Return pFormapago
        End Get
        Set(ByVal value As String)
            FunGeneral.Text2Vb(value, 8, varValue, 30)
            ' Object-to-String assignment converts late. If Text2Vb leaves varValue as Nothing,
            ' the field becomes Nothing rather than an empty string.
            pFormapago = varValue
        End Set
    End Property


    Public Property Nuevo() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Nuevo
        Get
            Return pNuevo
        End Get
        Set(ByVal value As Boolean)
            pNuevo = value
        End Set
    End Property


    Public Property Save_BNuevo() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_BNuevo
        Get
            ' Save_BNuevo pairs with Nuevo, but the pairing is only by convention: neither
            ' property reads or writes the other's field.
            Return pSave_BNuevo
        End Get
        Set(ByVal value As Boolean)
            pSave_BNuevo = value
        End Set
    End Property


    ''' <summary>
    ''' String here while CodAsignado is Double, so copying a value between the two needs a
    ''' conversion.
    ''' </summary>
    Public Property Save_CodAsignado() As String Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_CodAsignado
        Get
            Return pSave_CodAsignado
        End Get
        Set(ByVal value As String)
            FunGeneral.Text2Vb(value, 8, varValue, 20)
            ' The stored text is whatever Text2Vb returned for the string given, not a number.
            ' CodAsignado holds the Double instead.
            pSave_CodAsignado = varValue
        End Set
    End Property


    Public Property Save_CondPagoFiscal() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_CondPagoFiscal
        Get
            ' The stored text passes through an implicit String-to-Boolean conversion on every
            ' read.
            Return pSave_CondPagoFiscal
        End Get
        Set(ByVal value As Boolean)
            ' Assigning a Boolean to the String field stores the text "True" or "False". The
            ' getter turns that back into the same flag.
            pSave_CondPagoFiscal = value
        End Set
    End Property


    Public Property Save_Descripcion() As String Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_Descripcion
        Get
            Return pSave_Descripcion
        End Get
        Set(ByVal value As String)
            FunGeneral.Text2Vb(value, 8, varValue, 75)
            ' Uses the same 75 as Descripcion, so a value copied between the pair goes through
            ' identical conversion.
            pSave_Descripcion = varValue
        End Set
    End Property


    Public Property Save_Efectivo() As Boolean Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_Efectivo
        Get
            ' Read back the same way as Save_CondPagoFiscal, from the text form of the flag.
            Return pSave_Efectivo
        End Get
        Set(ByVal value As Boolean)
            ' Stored as "True" or "False" text, like Save_CondPagoFiscal.
            pSave_Efectivo = value
        End Set
    End Property


    Public Property Save_FormaPago() As String Implements elvavelParamGeneralesPuntoventasCE.IParamCondpagoIF.Save_FormaPago
        Get
            Return pSave_FormaPago
        End Get
        Set(ByVal value As String)
            FunGeneral.Text2Vb(value, 8, varValue, 30)
            ' Uses the same 30 as Formapago, so copying Formapago into Save_FormaPago converts it
            ' identically.
            pSave_FormaPago = varValue
        End Set
    End Property

End Class
