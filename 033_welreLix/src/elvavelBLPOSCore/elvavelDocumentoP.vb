' Holds one payment line of a sales document: its current field values, a parallel set of Save_
' snapshot values, and amounts derived from the owning document's exchange rates. Most string
' setters store the value returned by ElvavelParamGenerales.Text2Vb rather than the raw input.
' Some setters check input instead: the due date, the entered amount and the RUT fields. On
' rejection they show a message box and keep the previous value; the checks on the due date and
' RUT fields are skipped when swNoValidaPago is True. MontoIngreso and ValidaPagosSave derive
' MontoPago, Monto and MontoBimoneda. Modificado and SysPagosModif compare every tracked field
' with its snapshot. Option Compare Text makes every string "=" and "<>" here case-insensitive,
' including those change checks.
Option Compare Text
Imports System.Data.SqlClient
Namespace elvavelBLPOSCore

Public Class elvavelDocumentoP
    Implements brimeMex.brimeMex.IDocumentoP


    ''' <summary>
    ''' Owning document. It must be assigned before MontoIngreso is set and before FechaVcto is set
    ''' with swNoValidaPago False, because both setters read its Lock_Level, Fecha and Paridad.
    ''' </summary>
    Public Documento As elvavelDocumento

    ''' <summary>
    ''' Supplies the rounding precisions (DecimalesMoneda, DecimalesPago, DecimalesMonedaBase,
    ''' DecimalesBim) and the Bimoneda currency code. MontoIngreso and ValidaPagosSave read it, so
    ''' it must be assigned first.
    ''' </summary>
    Public Paramg As ElvavelParamGenerales
    ''' <summary>
    ''' Provides RoundB, which the MontoIngreso setter uses to round MontoPago.
    ''' </summary>
    Public FuncGeneral As New ElvavelGeneral
    Private pBNuevo As Boolean
#Region "Coneccion General"
    Private pStrConeccion As String
#End Region


#Region "Propiedades"
    Private pLinea As Long = 0
    Private pCodigoPago As String = ""
    Private pTipopago As String = ""
    ''' <summary>
    ''' The literal parses to 1 January 1900 whether the culture reads day or month first, so the
    ''' default does not depend on locale.
    ''' </summary>
    Private pFechaVcto As Date = CDate("01/01/1900")
    Private pMonto As Double = 0
    Private pMontoIngreso As Double = 0
    Private pMontoBimoneda As Double = 0
    Private pTipoDoctoPago As String = ""
    Private pNroDoctoPago As String = ""
    Private pCuenta As String = ""
    Private pEntidad As String = ""
    Private pNroDoctoPagoING As String = ""
    Private pTabPago_Idx As Integer = 0
    Private pTabPago_TipoDoctoPago As String = ""
    Private pTabPago_CuentaDeclaracion As String = ""
    Private pTabPago_CuentaPago As String = ""
    Private pNumAutoriza As String = ""
    Private pCuentaPago As String = ""
    Private pFechaVctoTarjeta As String = ""
    Private pPropietarioTarjeta As String = ""
    Private pFechaVctoDocto As Date = CDate("01/01/1900")
    Private pRutComprador As String = ""
    Private pRutGirador As String = ""
    Private pCodigoIf As String = ""
    Private pValorGenerico As String = ""
    Private pMontoPago As Double = 0
    Private pMonedaPago As String = ""
    Private pParidadpago As Double = 0
#End Region

#Region "Propiedades Save"
    ''' <summary>
    ''' None of the snapshot fields has an initializer. String snapshots start as Nothing, which
    ''' compares equal to "" in VB, but date snapshots start at Date.MinValue, not the 01/01/1900
    ''' default of the current fields.
    ''' </summary>
    Private pSave_Linea As Long
    Private pSave_LineaTipo As Long
    Private pSave_CodigoPago As String
    Private pSave_TipoPago As String
    Private pSave_FechaVcto As Date
    Private pSave_Monto As Double
    Private pSave_MontoIngreso As Double
    Private pSave_TipoDoctoPago As String
    Private pSave_NroDoctoPago As String
    Private pSave_Cuenta As String
    Private psave_entidad As String
    Private psave_NumAutoriza As String
    Private psave_CuentaPago As String
    Private pSave_FechaVctoTarjeta As String
    Private pSave_PropietarioTarjeta As String
    Private pSave_FechaVctoDocto As Date
    Private pSave_RutComprador As String
    Private pSave_RutGirador As String
    Private pSave_MontoPago As Double
    Private pSave_MonedaPago As String
    Private pSave_ParidadPago As Double
    Private psave_ValorGenerico As String
    ''' <summary>
    ''' Public flag with no logic in this class; nothing here reads it, and it is not part of either
    ''' change check.
    ''' </summary>
    Public deleted As Boolean
    Private pLineaTipo As Long = 0
    Public Property CodigoIf() As String Implements brimeMex.brimeMex.IDocumentoP.CodigoIf
        Get
            Return pCodigoIf
        End Get
        Set(ByVal Value As String)
            pCodigoIf = Value
        End Set
    End Property
#End Region

    Public Property BNuevo() As Boolean Implements brimeMex.brimeMex.IDocumentoP.BNuevo
        Get
            Return pBNuevo
        End Get
        Set(ByVal Value As Boolean)
            pBNuevo = Value
        End Set
    End Property

    Public Property CodigoPago() As String Implements brimeMex.brimeMex.IDocumentoP.CodigoPago
        Get
            CodigoPago = pCodigoPago
        End Get
        Set(ByVal Value As String)
            pCodigoPago = Value
        End Set
    End Property

    Public Property Cuenta() As String Implements brimeMex.brimeMex.IDocumentoP.Cuenta
        Get
            Cuenta = pCuenta
        End Get
        Set(ByVal Value As String)
            pCuenta = Value
        End Set
    End Property

    Public Property CuentaPago() As String Implements brimeMex.brimeMex.IDocumentoP.CuentaPago
        Get
            CuentaPago = pCuentaPago
        End Get
        Set(ByVal Value As String)
            ' The stored value is whatever Text2Vb writes into VValor, an untyped Object, not
            ' Value itself. The call's Boolean result is not checked, unlike in FechaVcto and
            ' MontoIngreso.
            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 30)
            pCuentaPago = VValor
        End Set
    End Property

    Public Property Entidad() As String Implements brimeMex.brimeMex.IDocumentoP.Entidad
        Get
            Entidad = pEntidad
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor

            ' Same normalisation as CuentaPago but with 100 as the last argument. ValidaPagosSave
            ' assigns "" through this setter, so the cleared value also passes through Text2Vb.
            Param.Text2Vb(Value, 8, VValor, 100)
            pEntidad = VValor
        End Set
    End Property

    Public Property FechaVcto() As Date Implements brimeMex.brimeMex.IDocumentoP.FechaVcto
        Get
            Return pFechaVcto
        End Get
        Set(ByVal Value As Date)

            Dim Param As New ElvavelParamGenerales, VValor, Vrt
            ' With swNoValidaPago set, the date is stored as given, skipping the lock, format and
            ' range checks. FechaVctoDocto is not updated on this path, so the two dates can
            ' diverge during loading.
            If Me.swNoValidaPago = True Then
                pFechaVcto = Value
            Else
                ' When the document's Lock_Level is above 1, the assignment is silently ignored
                ' and the old date stays.
                If Documento.Lock_Level > 1 Then
                Else
                    Vrt = Param.Text2Vb(CStr(Value), 7, VValor, -1)
                    If Vrt = False Then
                        MsgBox("Fecha Vencimiento inválida", MsgBoxStyle.Exclamation)
                    Else
                        ' The range check only applies when the date actually changes. Example:
                        ' document dated 10 March and a stored FechaVcto of 5 March (loaded
                        ' unvalidated); assigning 5 March again passes, while assigning 4 March is
                        ' rejected. "And" does not short-circuit, so CDate(VValor) is evaluated
                        ' even when the first test is False.
                        If FechaVcto <> VValor And CDate(VValor).Date < Documento.Fecha.Date Then
                            MsgBox("Fecha Vencimiento no puede ser menor a la fecha del documento", MsgBoxStyle.Exclamation)
                        Else
                            pFechaVcto = Value
                            ' A validated due date is mirrored into FechaVctoDocto, so both stay
                            ' equal after normal edits.
                            Me.FechaVctoDocto = Value
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    Public Property FechaVctoDocto() As Date Implements brimeMex.brimeMex.IDocumentoP.FechaVctoDocto
        Get
            Return pFechaVctoDocto
        End Get
        Set(ByVal Value As Date)
            pFechaVctoDocto = Value
        End Set
    End Property

    Public Property FechaVctoTarjeta() As String Implements brimeMex.brimeMex.IDocumentoP.FechaVctoTarjeta
        Get
            FechaVctoTarjeta = pFechaVctoTarjeta
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 6)
            pFechaVctoTarjeta = VValor
        End Set
    End Property

    Public Property Linea() As Long Implements brimeMex.brimeMex.IDocumentoP.Linea
        Get
            Return pLinea
        End Get
        Set(ByVal Value As Long)
            pLinea = Value
        End Set
    End Property

    Public Property MonedaPago() As String Implements brimeMex.brimeMex.IDocumentoP.MonedaPago
        Get
            Return pMonedaPago
        End Get
        Set(ByVal Value As String)
            pMonedaPago = Value
        End Set
    End Property

    Public Property Monto() As Double Implements brimeMex.brimeMex.IDocumentoP.Monto
        Get
            Return pMonto
        End Get
        Set(ByVal Value As Double)
            pMonto = Value
        End Set
    End Property

    Public Property MontoBimoneda() As Double Implements brimeMex.brimeMex.IDocumentoP.MontoBimoneda
        Get
            Return pMontoBimoneda
        End Get
        Set(ByVal Value As Double)
            pMontoBimoneda = Value
        End Set
    End Property

    Public Property MontoIngreso() As Double Implements brimeMex.brimeMex.IDocumentoP.MontoIngreso
        Get
            Return pMontoIngreso
        End Get
        Set(ByVal Value As Double)
            Dim Param As New ElvavelParamGenerales, VValor

            If Documento.Lock_Level > 1 Then
            Else
                ' Text2Vb is called with the currency precision from Paramg. The value it writes
                ' to VValor, not the raw Value, is the one checked for sign and stored.
                If (Not Param.Text2Vb(CStr(Value), 5, VValor, Paramg.DecimalesMoneda)) Then
                    MsgBox("Monto inválido", MsgBoxStyle.Exclamation)
                Else
                    If VValor < 0 Then
                        MsgBox("Monto del pago no puede ser negativo", MsgBoxStyle.Exclamation)
                    Else
                        pMontoIngreso = CDbl(VValor)
                        ' MontoPago is recomputed from the new amount, the document rate and the
                        ' current Paridadpago. A zero Paridadpago is treated as 1. Example:
                        ' MontoIngreso 100, Documento.Paridad 2, Paridadpago 4 gives 50; with
                        ' Paridadpago 0 it gives 200. Paridadpago must therefore be set before
                        ' MontoIngreso, since changing it later does not recompute MontoPago. This
                        ' setter ignores swNoValidaPago.
                        MontoPago = FuncGeneral.RoundB(MontoIngreso * Documento.Paridad / IIf(Paridadpago = 0, 1, Paridadpago), Paramg.DecimalesPago)
                    End If
                End If
            End If
        End Set
    End Property

    Public Property MontoPago() As Double Implements brimeMex.brimeMex.IDocumentoP.MontoPago
        Get
            Return pMontoPago
        End Get
        Set(ByVal Value As Double)
            pMontoPago = Value
        End Set
    End Property

    Public Property NroDoctoPago() As String Implements brimeMex.brimeMex.IDocumentoP.NroDoctoPago
        Get
            Return pNroDoctoPago
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 20)
            pNroDoctoPago = VValor
        End Set
    End Property

    ''' <summary>
    ''' Raw payment number kept apart from NroDoctoPago. ValidaPagosSave copies it into NroDoctoPago
    ''' only when it or TabPago_TipoDoctoPago is non-empty, and SysPagosModif compares the snapshot
    ''' against this field rather than NroDoctoPago.
    ''' </summary>
    Public Property NroDoctoPagoING() As String Implements brimeMex.brimeMex.IDocumentoP.NroDoctoPagoING
        Get
            NroDoctoPagoING = pNroDoctoPagoING
        End Get
        Set(ByVal Value As String)
            pNroDoctoPagoING = Value
        End Set
    End Property

    Public Property NumAutoriza() As String Implements brimeMex.brimeMex.IDocumentoP.NumAutoriza
        Get
            NumAutoriza = pNumAutoriza
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 20)
            pNumAutoriza = VValor
        End Set
    End Property

    ''' <summary>
    ''' Divisor in the MontoPago calculation of the MontoIngreso setter, where 0 is replaced by 1.
    ''' </summary>
    Public Property Paridadpago() As Double Implements brimeMex.brimeMex.IDocumentoP.Paridadpago
        Get
            Return pParidadpago
        End Get
        Set(ByVal Value As Double)
            pParidadpago = Value
        End Set
    End Property

    Public Property PropietarioTarjeta() As String Implements brimeMex.brimeMex.IDocumentoP.PropietarioTarjeta
        Get
            PropietarioTarjeta = pPropietarioTarjeta
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 80)
            pPropietarioTarjeta = VValor
        End Set
    End Property

    Public Property RutComprador() As String Implements brimeMex.brimeMex.IDocumentoP.RutComprador
        Get
            Return pRutComprador
        End Get
        Set(ByVal Value As String)
            Dim Param As New ElvavelParamGenerales, VValor
            ' The value is normalised before the bypass test, so Text2Vb runs on both paths.
            Param.Text2Vb(Value, 8, VValor, 80)
            If Me.swNoValidaPago = True Then
                pRutComprador = VValor
            Else
                'NUEVO --> BASE DE DATOS .....
                Dim BTaDocs As New zennoTec.elvavelPOSDA_Documentos
                ' PErr is cleared on every validated assignment and set only when the RUT is
                ' rejected, so it reflects the last validated RutComprador assignment; the
                ' unvalidated path leaves it unchanged.
                PErr = False
                ' Validation goes through the database using ConexionGL, which must be assigned
                ' first. Because "And" does not short-circuit, ValidaRut is still called for an
                ' empty string, but "" is always accepted whatever it returns.
                If BTaDocs.ValidaRut(VValor, ConexionGL) = False And VValor <> "" Then
                    MsgBox("Rut incorrecto", MsgBoxStyle.Exclamation)
                    PErr = True
                Else
                    pRutComprador = VValor
                End If
            End If
        End Set
    End Property

    Public Property RutGirador() As String Implements brimeMex.brimeMex.IDocumentoP.RutGirador
        Get
            Return pRutGirador
        End Get
        Set(ByVal Value As String)

            Dim Param As New ElvavelParamGenerales, VValor
            Param.Text2Vb(Value, 8, VValor, 80)
            If Me.swNoValidaPago = True Then
                Me.pRutGirador = VValor
            Else
                'NUEVO --> BASE DE DATOS .....
                Dim BTaDocs As New zennoTec.elvavelPOSDA_Documentos

                ' Same rule as RutComprador: an empty RUT is accepted and a rejected one keeps the
                ' old value. Unlike RutComprador, this setter never touches PErr.
                If BTaDocs.ValidaRut(VValor, ConexionGL) = False And VValor <> "" Then
                    MsgBox("Rut incorrecto", MsgBoxStyle.Exclamation)
                Else
                    pRutGirador = VValor
                End If
            End If

        End Set
    End Property

    Public Property Save_CodigoPago() As String Implements brimeMex.brimeMex.IDocumentoP.Save_CodigoPago
        Get
            Return pSave_CodigoPago
        End Get
        Set(ByVal Value As String)
            pSave_CodigoPago = Value
        End Set
    End Property

    Public Property Save_Cuenta() As String Implements brimeMex.brimeMex.IDocumentoP.Save_Cuenta
        Get
            Return pSave_Cuenta
        End Get
        Set(ByVal Value As String)
            pSave_Cuenta = Value
        End Set
    End Property

    Public Property save_CuentaPago() As String Implements brimeMex.brimeMex.IDocumentoP.save_CuentaPago
        Get
            Return psave_CuentaPago
        End Get
        Set(ByVal Value As String)
            psave_CuentaPago = Value
        End Set
    End Property

    Public Property save_entidad() As String Implements brimeMex.brimeMex.IDocumentoP.save_entidad
        Get
            Return psave_entidad
        End Get
        Set(ByVal Value As String)
            psave_entidad = Value
        End Set
    End Property

    Public Property Save_FechaVcto() As Date Implements brimeMex.brimeMex.IDocumentoP.Save_FechaVcto
        Get
            Return pSave_FechaVcto
        End Get
        Set(ByVal Value As Date)
            pSave_FechaVcto = Value
        End Set
    End Property

    Public Property Save_FechaVctoDocto() As Date Implements brimeMex.brimeMex.IDocumentoP.Save_FechaVctoDocto
        Get
            Return pSave_FechaVctoDocto
        End Get
        Set(ByVal Value As Date)
            pSave_FechaVctoDocto = Value
        End Set
    End Property

    Public Property Save_FechaVctoTarjeta() As String Implements brimeMex.brimeMex.IDocumentoP.Save_FechaVctoTarjeta
        Get
            Return pSave_FechaVctoTarjeta
        End Get
        Set(ByVal Value As String)
            pSave_FechaVctoTarjeta = Value
        End Set
    End Property

    Public Property Save_Linea() As Long Implements brimeMex.brimeMex.IDocumentoP.Save_Linea
        Get
            Return pSave_Linea
        End Get
        Set(ByVal Value As Long)
            pSave_Linea = Value
        End Set
    End Property

    Public Property Save_MonedaPago() As String Implements brimeMex.brimeMex.IDocumentoP.Save_MonedaPago
        Get
            Return pSave_MonedaPago
        End Get
        Set(ByVal Value As String)
            pSave_MonedaPago = Value
        End Set
    End Property

    Public Property Save_Monto() As Double Implements brimeMex.brimeMex.IDocumentoP.Save_Monto
        Get
            Return pSave_Monto
        End Get
        Set(ByVal Value As Double)
            pSave_Monto = Value
        End Set
    End Property

    Public Property Save_MontoIngreso() As Double Implements brimeMex.brimeMex.IDocumentoP.Save_MontoIngreso
        Get
            Return pSave_MontoIngreso
        End Get
        Set(ByVal Value As Double)
            pSave_MontoIngreso = Value
        End Set
    End Property

    Public Property Save_MontoPago() As Double Implements brimeMex.brimeMex.IDocumentoP.Save_MontoPago
        Get
            Return pSave_MontoPago
        End Get
        Set(ByVal Value As Double)
            pSave_MontoPago = Value
        End Set
    End Property

    Public Property Save_NroDoctoPago() As String Implements brimeMex.brimeMex.IDocumentoP.Save_NroDoctoPago
        Get
            Return pSave_NroDoctoPago
        End Get
        Set(ByVal Value As String)
            pSave_NroDoctoPago = Value
        End Set
    End Property

    Public Property save_NumAutoriza() As String Implements brimeMex.brimeMex.IDocumentoP.save_NumAutoriza
        Get
            Return psave_NumAutoriza
        End Get
        Set(ByVal Value As String)
            psave_NumAutoriza = Value
        End Set
    End Property

    Public Property Save_ParidadPago() As Double Implements brimeMex.brimeMex.IDocumentoP.Save_ParidadPago
        Get
            Return pSave_ParidadPago
        End Get
        Set(ByVal Value As Double)
            pSave_ParidadPago = Value
        End Set
    End Property

    Public Property Save_PropietarioTarjeta() As String Implements brimeMex.brimeMex.IDocumentoP.Save_PropietarioTarjeta
        Get
            Return pSave_PropietarioTarjeta
        End Get
        Set(ByVal Value As String)
            pSave_PropietarioTarjeta = Value
        End Set
    End Property

    Public Property Save_RutComprador() As String Implements brimeMex.brimeMex.IDocumentoP.Save_RutComprador
        Get
            Return pSave_RutComprador
        End Get
        Set(ByVal Value As String)
            pSave_RutComprador = Value
        End Set
    End Property

    Public Property Save_RutGirador() As String Implements brimeMex.brimeMex.IDocumentoP.Save_RutGirador
        Get
            Return pSave_RutGirador
        End Get
        Set(ByVal Value As String)
            pSave_RutGirador = Value
        End Set
    End Property

    Public Property Save_TipoDoctoPago() As String Implements brimeMex.brimeMex.IDocumentoP.Save_TipoDoctoPago
        Get
            Return pSave_TipoDoctoPago
        End Get
        Set(ByVal Value As String)
            pSave_TipoDoctoPago = Value
        End Set
    End Property

    Public Property Save_TipoPago() As String Implements brimeMex.brimeMex.IDocumentoP.Save_TipoPago
        Get
            Return pSave_TipoPago
        End Get
        Set(ByVal Value As String)
            pSave_TipoPago = Value
        End Set
    End Property

    Public Property save_ValorGenerico() As String Implements brimeMex.brimeMex.IDocumentoP.save_ValorGenerico
        Get
            Return psave_ValorGenerico
        End Get
        Set(ByVal Value As String)
            psave_ValorGenerico = Value
        End Set
    End Property

    Public Property StrConeccion() As String Implements brimeMex.brimeMex.IDocumentoP.StrConeccion
        Get
            Return pStrConeccion
        End Get
        Set(ByVal Value As String)
            pStrConeccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by ValidaPagosSave as the Cuenta when the document type's Tipopago is not "T".
    ''' </summary>
    Public Property TabPago_CuentaDeclaracion() As String Implements brimeMex.brimeMex.IDocumentoP.TabPago_CuentaDeclaracion
        Get
            Return pTabPago_CuentaDeclaracion
        End Get
        Set(ByVal Value As String)
            pTabPago_CuentaDeclaracion = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by ValidaPagosSave as the Cuenta in both branches for a document type whose Tipopago is
    ''' "T".
    ''' </summary>
    Public Property TabPago_CuentaPago() As String Implements brimeMex.brimeMex.IDocumentoP.TabPago_CuentaPago
        Get
            Return pTabPago_CuentaPago
        End Get
        Set(ByVal Value As String)
            pTabPago_CuentaPago = Value
        End Set
    End Property

    Public Property TabPago_Idx() As Integer Implements brimeMex.brimeMex.IDocumentoP.TabPago_Idx
        Get
            Return pTabPago_Idx
        End Get
        Set(ByVal Value As Integer)
            pTabPago_Idx = Value
        End Set
    End Property

    ''' <summary>
    ''' Together with NroDoctoPagoING, selects the branch in ValidaPagosSave: if both are empty, the
    ''' document's own type and number are used instead.
    ''' </summary>
    Public Property TabPago_TipoDoctoPago() As String Implements brimeMex.brimeMex.IDocumentoP.TabPago_TipoDoctoPago
        Get
            Return pTabPago_TipoDoctoPago
        End Get
        Set(ByVal Value As String)
            pTabPago_TipoDoctoPago = Value
        End Set
    End Property

    Public Property TipoDoctoPago() As String Implements brimeMex.brimeMex.IDocumentoP.TipoDoctoPago
        Get
            Return pTipoDoctoPago
        End Get
        Set(ByVal Value As String)
            pTipoDoctoPago = Value
        End Set
    End Property

    Public Property Tipopago() As String Implements brimeMex.brimeMex.IDocumentoP.Tipopago
        Get
            Return pTipopago
        End Get
        Set(ByVal Value As String)
            pTipopago = Value
        End Set
    End Property

    Public Property ValorGenerico() As String Implements brimeMex.brimeMex.IDocumentoP.ValorGenerico
        Get
            Return pValorGenerico
        End Get
        Set(ByVal Value As String)
            pValorGenerico = Value
        End Set
    End Property

    ''' <summary>
    ''' True when any tracked field differs from its Save_ snapshot. String fields compare
    ''' case-insensitively, so changing "abc" to "ABC" is not detected. A fresh instance reports
    ''' True before snapshots are copied, because FechaVcto (01/01/1900) differs from Save_FechaVcto
    ''' (Date.MinValue). MontoBimoneda, CodigoIf, LineaTipo and the TabPago_ fields are not
    ''' compared. Assigning to this property does nothing.
    ''' </summary>
    Public Property Modificado() As Boolean Implements brimeMex.brimeMex.IDocumentoP.Modificado
        Get
            Return (Not (Save_Linea = Linea)) Or _
                    (Not (Save_CodigoPago = CodigoPago)) Or _
                    (Not (Save_TipoPago = Tipopago)) Or _
                    (Not (Save_FechaVcto = FechaVcto)) Or _
                    (Not (Save_Monto = Monto)) Or _
                    (Not (Save_MontoIngreso = MontoIngreso)) Or _
                    (Not (Save_TipoDoctoPago = TipoDoctoPago)) Or _
                    (Not (Save_NroDoctoPago = NroDoctoPago)) Or _
                    (Not (Save_Cuenta = Cuenta)) Or _
                    (Not (save_entidad = Entidad)) Or _
                    (Not (save_NumAutoriza = NumAutoriza)) Or _
                    (Not (save_CuentaPago = CuentaPago)) Or _
                    (Not (Save_FechaVctoTarjeta = FechaVctoTarjeta)) Or _
                    (Not (Save_PropietarioTarjeta = PropietarioTarjeta)) Or _
                    (Not (Save_FechaVctoDocto = FechaVctoDocto)) Or _
                    (Not (Save_RutComprador = RutComprador)) Or _
                    (Not (Save_RutGirador = RutGirador)) Or _
                    (Not (Save_MontoPago = MontoPago)) Or _
                    (Not (Save_MonedaPago = MonedaPago)) Or _
                    (Not (Save_ParidadPago = Paridadpago)) Or _
                    (Not (save_ValorGenerico = ValorGenerico))


        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property LineaTipo() As Long Implements brimeMex.brimeMex.IDocumentoP.LineaTipo
        Get
            Return pLineaTipo
        End Get
        Set(ByVal Value As Long)
            pLineaTipo = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared only by SysPagosModif, not by Modificado.
    ''' </summary>
    Public Property Save_LineaTipo() As Long Implements brimeMex.brimeMex.IDocumentoP.Save_LineaTipo
        Get
            Return pSave_LineaTipo
        End Get
        Set(ByVal Value As Long)
            pSave_LineaTipo = Value
        End Set
    End Property


    ''' <summary>
    ''' Derives the stored amounts and the document-reference fields before a save. Inside the body,
    ''' "documento" is the parameter, which hides the Documento field because VB names are
    ''' case-insensitive. No return value is assigned, so the function always yields False and is
    ''' used only for its side effects.
    ''' </summary>
    Public Function ValidaPagosSave(ByVal pago As elvavelDocumentoP, ByVal documento As elvavelDocumento) As Boolean

        ' Base-currency amount taken from MontoIngreso, not from MontoPago. Example: MontoIngreso
        ' 100 at Paridad 2 gives 200. Math.Round without a mode rounds midpoints to even, so 2.5
        ' at 0 decimals becomes 2.
        Monto = Math.Round(MontoIngreso * documento.Paridad, Paramg.DecimalesMonedaBase)

        ' Uses the second-currency rate only when the document is not already in the Bimoneda
        ' currency and the rate is positive. Example: Monto 200 with ParidadBimoneda 4 gives 50.
        ' Otherwise MontoIngreso is only rounded, which also avoids dividing by zero.
        If Paramg.Bimoneda <> documento.Moneda And documento.ParidadBimoneda > 0 Then
            MontoBimoneda = Math.Round((Monto / documento.ParidadBimoneda), Paramg.DecimalesBim)
        Else
            MontoBimoneda = Math.Round(MontoIngreso, Paramg.DecimalesBim)
        End If


        ' An empty payment type is filled from the document type's default; a type already set is
        ' kept.
        If Tipopago = "" Then
            Tipopago = documento.CurTipoDocto.Tipopago
        End If
        ' Under Option Compare Text this test also matches a lowercase "t".
        If documento.CurTipoDocto.Tipopago = "T" Then
            If TabPago_TipoDoctoPago = "" And NroDoctoPagoING = "" Then
                ' Left keeps at most the first 20 characters of the document type, so a
                ' 25-character type loses its last 5 characters and a shorter one is copied
                ' unchanged.
                TipoDoctoPago = Left(documento.TipoDocto, 20)
                NroDoctoPago = documento.Numero
                Cuenta = TabPago_CuentaPago
                Entidad = ""
            Else
                TipoDoctoPago = TabPago_TipoDoctoPago
                NroDoctoPago = NroDoctoPagoING
                Cuenta = TabPago_CuentaPago
            End If
        Else
            ' For document types whose Tipopago is not "T", the payment always points to the
            ' document itself and any user-entered TabPago_TipoDoctoPago or NroDoctoPagoING is
            ' ignored.
            TipoDoctoPago = Left(documento.TipoDocto, 20)
            NroDoctoPago = documento.Numero
            Cuenta = TabPago_CuentaDeclaracion
            Entidad = ""
        End If

    End Function

    Public Property CkeckCredito() As Boolean Implements brimeMex.brimeMex.IDocumentoP.CkeckCredito
        Get
            Return pCkeckCredito
        End Get
        Set(ByVal value As Boolean)
            pCkeckCredito = value
        End Set
    End Property
    ''' <summary>
    ''' Declared with Dim at class level, so it is Private; it backs CkeckCredito only.
    ''' </summary>
    Dim pCkeckCredito As Boolean
#Region "Variables Calulo"
    ''' <summary>
    ''' Like Modificado but not part of the interface. It compares Save_NroDoctoPago with
    ''' NroDoctoPagoING instead of NroDoctoPago, and it also compares LineaTipo. After
    ''' ValidaPagosSave fills NroDoctoPago from the document number, this property and Modificado
    ''' can therefore disagree. Assigning to it does nothing.
    ''' </summary>
    Public Property SysPagosModif() As Boolean
        Get
            Return (Not (Save_Linea = Linea)) Or _
                   (Not (Save_CodigoPago = CodigoPago)) Or _
                   (Not (Save_TipoPago = Tipopago)) Or _
                   (Not (Save_FechaVcto = FechaVcto)) Or _
                   (Not (Save_Monto = Monto)) Or _
                   (Not (Save_MontoIngreso = MontoIngreso)) Or _
                   (Not (Save_TipoDoctoPago = TipoDoctoPago)) Or _
                   (Not (Save_NroDoctoPago = NroDoctoPagoING)) Or _
                   (Not (Save_Cuenta = Cuenta)) Or _
                   (Not (save_entidad = Entidad)) Or _
                   (Not (save_NumAutoriza = NumAutoriza)) Or _
                   (Not (save_CuentaPago = CuentaPago)) Or _
                   (Not (Save_FechaVctoTarjeta = FechaVctoTarjeta)) Or _
                   (Not (Save_PropietarioTarjeta = PropietarioTarjeta)) Or _
                   (Not (Save_FechaVctoDocto = FechaVctoDocto)) Or _
                   (Not (Save_RutComprador = RutComprador)) Or _
                   (Not (Save_RutGirador = RutGirador)) Or _
                   (Not (Save_MontoPago = MontoPago)) Or _
                   (Not (Save_MonedaPago = MonedaPago)) Or _
                   (Not (Save_ParidadPago = Paridadpago)) Or _
                   (Not (save_ValorGenerico = ValorGenerico)) Or _
                   (Not (LineaTipo = Save_LineaTipo))
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Public field backing swNoValidaPago, so it can be changed without going through the
    ''' property.
    ''' </summary>
    Public pSwNoValidaPago As Boolean
    ''' <summary>
    ''' When True, the FechaVcto, RutComprador and RutGirador setters store values without their
    ''' checks. Other string setters still normalise through Text2Vb, and MontoIngreso still
    ''' enforces its lock, format and sign rules.
    ''' </summary>
    Public Property swNoValidaPago() As Boolean Implements brimeMex.brimeMex.IDocumentoP.swNoValidaPago
        Get
            Return pSwNoValidaPago
        End Get
        Set(ByVal Value As Boolean)
            pSwNoValidaPago = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Connection passed to ValidaRut by the RUT setters; it must be assigned before either is set
    ''' with swNoValidaPago False.
    ''' </summary>
    Public ConexionGL As SqlClient.SqlConnection
    ''' <summary>
    ''' Error flag written only by the RutComprador setter.
    ''' </summary>
    Public PErr As Boolean

End Class


End Namespace
