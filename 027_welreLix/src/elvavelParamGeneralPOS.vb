' Carries point-of-sale general parameters (company, SQL connection, and payment-condition
' collections and table) and loads or saves fiscal-printer payment conditions through
' ElvavelDA_paramGeneralesPOS. Both the loader and the saver work on an instance passed in rather
' than on Me, and they hand that instance to the data-access object. Saving opens its transaction
' on the passed instance's ConexionGL, so that connection must be set before Write_CondPagoIF is
' called.
Imports System.Data.SqlClient
Imports elvavelParamGeneralesPuntoventasCE

Public Class elvavelParamGeneralPOS
    Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS

    Private pEmpresa As String
    Private pConexionGL As SqlConnection
    Private pImpresoraFiscalCondpago As Collection
    Private pDtGrFormaPagoImp As DataTable
    Private pDelImpFormaPago As Collection
    ''' <summary>
    ''' Used in this class only by the Empresa setter to convert the incoming value.
    ''' </summary>
    Public FunGeneral As New ElvavelGeneral
    Private varValue As Object

    Public Property ConexionGL() As System.Data.SqlClient.SqlConnection Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS.ConexionGL
        Get
            Return pConexionGL
        End Get
        Set(ByVal value As System.Data.SqlClient.SqlConnection)
            pConexionGL = value
        End Set
    End Property


    Public Property DelImpFormaPago() As Collection Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS.DelImpFormaPago
        Get
            Return pDelImpFormaPago
        End Get
        Set(ByVal value As Collection)
            pDelImpFormaPago = value
        End Set
    End Property


    Public Property DtGrFormaPagoImp() As System.Data.DataTable Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS.DtGrFormaPagoImp
        Get
            Return pDtGrFormaPagoImp
        End Get
        Set(ByVal value As System.Data.DataTable)
            pDtGrFormaPagoImp = value
        End Set
    End Property

    Public Property Empresa() As String Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal value As String)
            ' The setter does not store the argument as given. Text2Vb writes its result into the
            ' shared varValue field, and that result becomes pEmpresa.
            FunGeneral.Text2Vb(value, 8, varValue, 20)
            pEmpresa = varValue
        End Set
    End Property

    Public Property ImpresoraFiscalCondpago() As Collection Implements elvavelParamGeneralesPuntoventasCE.IParamGeneralPOS.ImpresoraFiscalCondpago
        Get
            Return pImpresoraFiscalCondpago
        End Get
        Set(ByVal value As Collection)
            pImpresoraFiscalCondpago = value
        End Set
    End Property
    ''' <summary>
    ''' Fills the argument's ImpresoraFiscalCondpago, not this instance's. Any previous collection
    ''' is replaced by one new elvavelFormaPagoIF per row of the first result table; zero rows leaves it
    ''' empty.
    ''' </summary>
    Public Sub LeeCondPagoIF(ByVal ParamGeneralPos As elvavelParamGeneralPOS)
        Dim nFilas As Integer
        Dim poIFPagoAsignado As New elvavelFormaPagoIF

        Dim RaltaRenDAC As New ElvavelDA_paramGeneralesPOS
        Dim dsImpresora As DataSet
        RaltaRenDAC.ParamGeneralesPOSERP = ParamGeneralPos
        RaltaRenDAC.LoadFormaPagoImpresora()
        dsImpresora = RaltaRenDAC.ReturnDS
        ' The collection is replaced before the rows are counted. This means one blank
        ' elvavelFormaPagoIF per row already exists when the dataset is handed to the loading call
        ' below. For example, three rows give items at the 1-based Collection positions 1 to 3.
        ParamGeneralPos.ImpresoraFiscalCondpago = New Collection
        nFilas = dsImpresora.Tables(0).Rows.Count

        For i As Integer = 1 To nFilas
            poIFPagoAsignado = New elvavelFormaPagoIF
            ParamGeneralPos.ImpresoraFiscalCondpago.Add(poIFPagoAsignado)
        Next i

        RaltaRenDAC.ParamGeneralesPOSERP = ParamGeneralPos
        RaltaRenDAC.CargarColeccionFormaPagoImp(dsImpresora)

    End Sub

    ''' <summary>
    ''' Returns True only after both data-access calls report "1" and the transaction is committed.
    ''' Otherwise it rolls back, shows a critical message box and returns False.
    ''' </summary>
    Public Function Write_CondPagoIF(ByVal ParamGeneralPos As elvavelParamGeneralPOS) As Boolean
        Dim RaltaRenDAC As New ElvavelDA_paramGeneralesPOS
        Dim varFormaPago As String
        'Inicio la transacción
        RaltaRenDAC.BeginTransaccion(ParamGeneralPos.ConexionGL)

        RaltaRenDAC.ParamGeneralesPOSERP = ParamGeneralPos
        ' And does not short-circuit, so the delete call runs even when the update has not
        ' returned "1". Both results are compared with the string "1".
        If RaltaRenDAC.UpdateFormaPagoCaja(varFormaPago) = "1" And RaltaRenDAC.EliminarRegistroFormaPago(varFormaPago) = "1" Then
            RaltaRenDAC.CommitTransaccion()
        Else
            RaltaRenDAC.RollbackTransaccion()
            MsgBox("Error al grabar Condiciones de Pago.", MsgBoxStyle.Critical, "Mantenedor Impresora")
            Return False
        End If
        Return True
    End Function
End Class
