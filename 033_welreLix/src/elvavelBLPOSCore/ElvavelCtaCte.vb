' Loads a customer's current account and checks and lists its credit position for the sale
' document held in Documento. LeerCtaCte fills an ElvavelCtaCte through
' zennoTec.elvavelPOSDA_Ctacte, converts the credit limit to the base currency and copies the four
' discount percentages to the document. Check_Credito then tests credit expiry, the limit and
' overdue debt. Check_Saldos and Check_SaldosD read the pending balances into ColPaso, then build
' summary or detail rows: Check_Saldos writes them as objects in ColPendientes, and Check_SaldosD
' writes them as rows in DtGrPendientes and DtGrPendientesD. ParamG, paramC and Documento must be
' assigned before LeerCtaCte, LeerDiasMora, Check_Credito and the saldo methods run, because those
' methods read them.
Option Explicit On
Imports System.Data.SqlClient
Namespace elvavelBLPOSCore
''' <summary>
''' Implements ICtaCte, so other code can work with it through that interface. It also holds the
''' output collections and tables that the saldo methods fill.
''' </summary>
Public Class ElvavelCtaCte
    Implements brimeMex.brimeMex.ICtaCte
    ''' <summary>
    ''' Supplies MonedaBase, FechaContab, ModoCtaCte, AuxCliente, number formats and decimals to
    ''' every check below. It is not created here, so the caller must set it.
    ''' </summary>
    Public ParamG As ElvavelParamGenerales
    ''' <summary>
    ''' The sale document the checks work against. LeerCtaCte writes its discount percentages, and
    ''' the saldo methods read its dates, amounts, payments and totals.
    ''' </summary>
    Public Documento As elvavelDocumento
    ''' <summary>
    ''' Passed to ParamG.BuscarParidad when the credit limit is converted to the base currency.
    ''' </summary>
    Public paramC As elvavelComercial
    Private pBNuevo As Boolean
    Private pStrConeccion As String
    ''' <summary>
    ''' Connection given to LoadCta_SaldoCliente by both saldo methods.
    ''' </summary>
    Private pConexionGL As SqlClient.SqlConnection
    Private pEmpresa As String
    Private pCliente As String
    Private pRazonSocial As String
    Private prut As String
    Private pLimiteCredito As Double
    Private pNombreDireccion As String
    Private pDireccion As String
    Private pCiudad As String
    Private pRegion As String
    Private pComuna As String
    Private pPais As String
    Private pTelefonoCliente1 As String
    Private pTelefonoCliente2 As String
    Private pEmailCliente As String
    Private pEsSap As Boolean

    ''' <summary>
    ''' These backing fields are Public, so callers can write them directly as well as through the
    ''' properties of the same name, and both paths see the same value.
    ''' </summary>
    Public pTipo As String         ' Agregadas el 4-1999
    Public pId As String
    Public pCodLegal As String
    Public pVigencia As String
    Public pEjecutivo As String
    Public pLPrecio As String
    Public pcondpago As String
    Public pZona As String
    Public pVigenciaCredito As Date
    Public pRetrasoCredito As Long
    Public piCondPago As Integer
    Public pLimMoneda As String
    Public pIsBloqueado As Boolean
    Public pComenBloqueo As String
    Private pcodPostal As String
    Private pModoEnvio As String
    Private pComentario As String
    Private pGrupo As String
    Private pTipoC As String
    Private pDireccionEnvio As String
    Private pEstadoDir As String
    Private pContacto As String
    Private pemail As String
    Private pfax As String
    Private pPorcDr1 As Double
    Private pPorcDr2 As Double
    Private pPorcDr3 As Double
    Private pPorcDr4 As Double
    Private psigla As String
    Private ptelefono As String
    Private pgiro As String
    ''' <summary>
    ''' Result codes compared against the Char returned by LoadCtaCte, LoadLimiteCredito and
    ''' Check_Credito. LeerCtaCte treats ReturnVac as the account not being found, ReturnOk as
    ''' success and ReturnErr as a failure.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"
    ''' <summary>
    ''' Holds one ElvavelCredito per pending-balance row. It is rebuilt on each saldo call and
    ''' filled by CargarColeccionPendientes.
    ''' </summary>
    Public ColPaso As New Collection
    ''' <summary>
    ''' Output of Check_Saldos: ElvavelCredResumen or ElvavelDetalle objects in display order,
    ''' ending with a total row when any row was added.
    ''' </summary>
    Public ColPendientes As New Collection
    ''' <summary>
    ''' The last DataSet returned by Show_saldos in the saldo methods. EstructuraDTS declares its
    ''' own local ds and leaves this field alone.
    ''' </summary>
    Public ds As DataSet
    ''' <summary>
    ''' Output tables of Check_SaldosD, replaced by EstructuraDTS. DtGrPendientes holds summary rows
    ''' and DtGrPendientesD holds detail rows, each written by column index 0 to 6.
    ''' </summary>
    Public DtGrPendientes As New DataTable
    Public DtGrPendientesD As New DataTable
    ''' <summary>
    ''' Text of the last failure from Check_Credito or the saldo methods. Nothing here clears it
    ''' when a later call succeeds.
    ''' </summary>
    Public MsgErrorInt As String

    Private Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Most ICtaCte properties below only return their backing field and store into it, with no
    ''' checks or conversions.
    ''' </summary>
    Public Property BNuevo As Boolean Implements brimeMex.brimeMex.ICtaCte.BNuevo
        Get
            BNuevo = pBNuevo
        End Get
        Set(ByVal Value As Boolean)
            pBNuevo = Value
        End Set
    End Property

    Public Property Ciudad As String Implements brimeMex.brimeMex.ICtaCte.Ciudad
        Get
            Ciudad = pCiudad
        End Get
        Set(ByVal Value As String)
            pCiudad = Value
        End Set
    End Property

    Public Property Cliente As String Implements brimeMex.brimeMex.ICtaCte.Cliente
        Get
            Cliente = pCliente
        End Get
        Set(ByVal Value As String)
            pCliente = Value
        End Set
    End Property

    Public Property Comuna As String Implements brimeMex.brimeMex.ICtaCte.Comuna
        Get
            Comuna = pComuna
        End Get
        Set(ByVal Value As String)
            pComuna = Value
        End Set
    End Property

    Public Property ConexionGL As SqlClient.SqlConnection Implements brimeMex.brimeMex.ICtaCte.ConexionGL
        Get
            ConexionGL = pConexionGL
        End Get
        Set(ByVal Value As SqlClient.SqlConnection)
            pConexionGL = Value
        End Set
    End Property

    Public Property Direccion As String Implements brimeMex.brimeMex.ICtaCte.Direccion
        Get
            Direccion = pDireccion
        End Get
        Set(ByVal Value As String)
            pDireccion = Value
        End Set
    End Property

    Public Property EmailCliente As String Implements brimeMex.brimeMex.ICtaCte.EmailCliente
        Get
            EmailCliente = pEmailCliente
        End Get
        Set(ByVal Value As String)
            pEmailCliente = Value
        End Set
    End Property

    Public Property Empresa As String Implements brimeMex.brimeMex.ICtaCte.Empresa
        Get
            Empresa = pEmpresa
        End Get
        Set(ByVal Value As String)
            pEmpresa = Value
        End Set
    End Property

    ''' <summary>
    ''' LeerCtaCte overwrites this with the limit converted to the base currency, so after a load
    ''' the value is no longer in LimMoneda units.
    ''' </summary>
    Public Property LimiteCredito As Double Implements brimeMex.brimeMex.ICtaCte.LimiteCredito
        Get
            LimiteCredito = pLimiteCredito
        End Get
        Set(ByVal Value As Double)
            pLimiteCredito = Value
        End Set
    End Property

    Public Property NombreDireccion As String Implements brimeMex.brimeMex.ICtaCte.NombreDireccion
        Get
            NombreDireccion = pNombreDireccion
        End Get
        Set(ByVal Value As String)
            pNombreDireccion = Value
        End Set
    End Property

    Public Property Pais As String Implements brimeMex.brimeMex.ICtaCte.Pais
        Get
            Pais = pPais
        End Get
        Set(ByVal Value As String)
            pPais = Value
        End Set
    End Property

    Public Property RazonSocial As String Implements brimeMex.brimeMex.ICtaCte.RazonSocial
        Get
            RazonSocial = pRazonSocial
        End Get
        Set(ByVal Value As String)
            pRazonSocial = Value
        End Set
    End Property

    Public Property Region As String Implements brimeMex.brimeMex.ICtaCte.Region
        Get
            Region = pRegion
        End Get
        Set(ByVal Value As String)
            pRegion = Value
        End Set
    End Property

    Public Property rut As String Implements brimeMex.brimeMex.ICtaCte.rut
        Get
            rut = prut
        End Get
        Set(ByVal Value As String)
            prut = Value
        End Set
    End Property

    Public Property StrConeccion As String Implements brimeMex.brimeMex.ICtaCte.StrConeccion
        Get
            StrConeccion = pStrConeccion
        End Get
        Set(ByVal Value As String)
            pStrConeccion = Value
        End Set
    End Property

    Public Property TelefonoCliente1 As String Implements brimeMex.brimeMex.ICtaCte.TelefonoCliente1
        Get
            TelefonoCliente1 = pTelefonoCliente1
        End Get
        Set(ByVal Value As String)
            pTelefonoCliente1 = Value
        End Set
    End Property

    Public Property TelefonoCliente2 As String Implements brimeMex.brimeMex.ICtaCte.TelefonoCliente2
        Get
            TelefonoCliente2 = pTelefonoCliente2
        End Get
        Set(ByVal Value As String)
            pTelefonoCliente2 = Value
        End Set
    End Property

    Public Property EsSap As Boolean Implements brimeMex.brimeMex.ICtaCte.EsSap
        Get
            EsSap = pEsSap
        End Get
        Set(ByVal Value As Boolean)
            pEsSap = Value
        End Set
    End Property

    Public Property CodLegal As String Implements brimeMex.brimeMex.ICtaCte.CodLegal
        Get
            CodLegal = pCodLegal
        End Get
        Set(ByVal Value As String)
            pCodLegal = Value
        End Set
    End Property

    Public Property codPostal As String Implements brimeMex.brimeMex.ICtaCte.codPostal
        Get
            codPostal = pcodPostal
        End Get
        Set(ByVal Value As String)
            pcodPostal = Value
        End Set
    End Property

    Public Property ComenBloqueo As String Implements brimeMex.brimeMex.ICtaCte.ComenBloqueo
        Get
            ComenBloqueo = pComenBloqueo
        End Get
        Set(ByVal Value As String)
            pComenBloqueo = Value
        End Set
    End Property

    Public Property Comentario As String Implements brimeMex.brimeMex.ICtaCte.Comentario
        Get
            Comentario = pComentario
        End Get
        Set(ByVal Value As String)
            pComentario = Value
        End Set
    End Property

    Public Property condpago As String Implements brimeMex.brimeMex.ICtaCte.condpago
        Get
            condpago = pcondpago
        End Get
        Set(ByVal Value As String)
            pcondpago = Value
        End Set
    End Property

    Public Property Contacto As String Implements brimeMex.brimeMex.ICtaCte.Contacto
        Get
            Contacto = pContacto
        End Get
        Set(ByVal Value As String)
            pContacto = Value
        End Set
    End Property

    Public Property DireccionEnvio As String Implements brimeMex.brimeMex.ICtaCte.DireccionEnvio
        Get
            DireccionEnvio = pDireccionEnvio
        End Get
        Set(ByVal Value As String)
            pDireccionEnvio = Value
        End Set
    End Property

    Public Property Ejecutivo As String Implements brimeMex.brimeMex.ICtaCte.Ejecutivo
        Get
            Ejecutivo = pEjecutivo
        End Get
        Set(ByVal Value As String)
            pEjecutivo = Value
        End Set
    End Property

    Public Property email As String Implements brimeMex.brimeMex.ICtaCte.email
        Get
            email = pemail
        End Get
        Set(ByVal Value As String)
            pemail = Value
        End Set
    End Property

    Public Property EstadoDir As String Implements brimeMex.brimeMex.ICtaCte.EstadoDir
        Get
            EstadoDir = pEstadoDir
        End Get
        Set(ByVal Value As String)
            pEstadoDir = Value
        End Set
    End Property

    Public Property fax As String Implements brimeMex.brimeMex.ICtaCte.fax
        Get
            fax = pfax
        End Get
        Set(ByVal Value As String)
            pfax = Value
        End Set
    End Property

    Public Property giro As String Implements brimeMex.brimeMex.ICtaCte.giro
        Get
            giro = pgiro
        End Get
        Set(ByVal Value As String)
            pgiro = Value
        End Set
    End Property

    Public Property Grupo As String Implements brimeMex.brimeMex.ICtaCte.Grupo
        Get
            Grupo = pGrupo
        End Get
        Set(ByVal Value As String)
            pGrupo = Value
        End Set
    End Property

    Public Property iCondPago As Integer Implements brimeMex.brimeMex.ICtaCte.iCondPago
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public Property Id As String Implements brimeMex.brimeMex.ICtaCte.Id
        Get
            Id = pId
        End Get
        Set(ByVal Value As String)
            pId = Value
        End Set
    End Property

    Public Property IsBloqueado As Boolean Implements brimeMex.brimeMex.ICtaCte.IsBloqueado
        Get
            IsBloqueado = pIsBloqueado
        End Get
        Set(ByVal Value As Boolean)
            pIsBloqueado = Value
        End Set
    End Property

    Public Property LimMoneda As String Implements brimeMex.brimeMex.ICtaCte.LimMoneda
        Get
            LimMoneda = pLimMoneda
        End Get
        Set(ByVal Value As String)
            pLimMoneda = Value
        End Set
    End Property

    Public Property LPrecio As String Implements brimeMex.brimeMex.ICtaCte.LPrecio
        Get
            LPrecio = pLPrecio
        End Get
        Set(ByVal Value As String)
            pLPrecio = Value
        End Set
    End Property

    Public Property ModoEnvio As String Implements brimeMex.brimeMex.ICtaCte.ModoEnvio
        Get
            ModoEnvio = pModoEnvio
        End Get
        Set(ByVal Value As String)
            pModoEnvio = Value
        End Set
    End Property

    ''' <summary>
    ''' PorcDr1 to PorcDr4 are copied to the document at the end of LeerCtaCte.
    ''' </summary>
    Public Property PorcDr1 As Double Implements brimeMex.brimeMex.ICtaCte.PorcDr1
        Get
            PorcDr1 = pPorcDr1
        End Get
        Set(ByVal Value As Double)
            pPorcDr1 = Value
        End Set
    End Property

    Public Property PorcDr2 As Double Implements brimeMex.brimeMex.ICtaCte.PorcDr2
        Get
            PorcDr2 = pPorcDr2
        End Get
        Set(ByVal Value As Double)
            pPorcDr2 = Value
        End Set
    End Property

    Public Property PorcDr3 As Double Implements brimeMex.brimeMex.ICtaCte.PorcDr3
        Get
            PorcDr3 = pPorcDr3
        End Get
        Set(ByVal Value As Double)
            pPorcDr3 = Value
        End Set
    End Property

    Public Property PorcDr4 As Double Implements brimeMex.brimeMex.ICtaCte.PorcDr4
        Get
            PorcDr4 = pPorcDr4
        End Get
        Set(ByVal Value As Double)
            pPorcDr4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Check_Credito runs its overdue check only while this value is above zero.
    ''' </summary>
    Public Property RetrasoCredito As Long Implements brimeMex.brimeMex.ICtaCte.RetrasoCredito
        Get
            RetrasoCredito = pRetrasoCredito
        End Get
        Set(ByVal Value As Long)
            pRetrasoCredito = Value
        End Set
    End Property

    Public Property sigla As String Implements brimeMex.brimeMex.ICtaCte.sigla
        Get
            sigla = psigla
        End Get
        Set(ByVal Value As String)
            psigla = Value
        End Set
    End Property

    Public Property telefono As String Implements brimeMex.brimeMex.ICtaCte.telefono
        Get
            telefono = ptelefono
        End Get
        Set(ByVal Value As String)
            ptelefono = Value
        End Set
    End Property

    Public Property Tipo As String Implements brimeMex.brimeMex.ICtaCte.Tipo
        Get
            Tipo = pTipo
        End Get
        Set(ByVal Value As String)
            pTipo = Value
        End Set
    End Property

    Public Property TipoC As String Implements brimeMex.brimeMex.ICtaCte.TipoC
        Get
            TipoC = pTipoC
        End Get
        Set(ByVal Value As String)
            pTipoC = Value
        End Set
    End Property

    ''' <summary>
    ''' When this is "A", Check_Credito leaves the current document out of the balance it compares
    ''' with the limit.
    ''' </summary>
    Public Property Vigencia As String Implements brimeMex.brimeMex.ICtaCte.Vigencia
        Get
            Vigencia = pVigencia
        End Get
        Set(ByVal Value As String)
            pVigencia = Value
        End Set
    End Property

    ''' <summary>
    ''' Check_Credito skips the expiry test when this holds the fixed sentinel date it compares
    ''' against; otherwise it rejects documents dated after this value.
    ''' </summary>
    Public Property VigenciaCredito As Date Implements brimeMex.brimeMex.ICtaCte.VigenciaCredito
        Get
            VigenciaCredito = pVigenciaCredito
        End Get
        Set(ByVal Value As Date)
            pVigenciaCredito = Value
        End Set
    End Property

    Public Property Zona As String Implements brimeMex.brimeMex.ICtaCte.Zona
        Get
            Zona = pZona
        End Get
        Set(ByVal Value As String)
            pZona = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads account ID of type Ttipocta into ctacte and returns False only after showing an error
    ''' box. An empty ID returns True without loading anything. A not-found result also returns True
    ''' but skips the currency and discount steps. Example: a limit of 1000 in a currency whose
    ''' paridad on Documento.Fecha is 900 becomes 900000 in the base currency.
    ''' </summary>
    Public Function LeerCtaCte(ByVal ID As String, ByVal pCheckVigencia As Boolean, ByVal ctacte As elvavelBLPOSCore.ElvavelCtaCte, ByVal modoctacte As String, ByVal Ttipocta As String) As Boolean
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        Dim paridad As Double, vErr As Char
        If Len(ID) = 0 Then
            ctacte = New ElvavelCtaCte
            Return (True)
        End If

        ' ctacte is attached to the loader, and the values read afterwards, such as LimMoneda,
        ' LimiteCredito and PorcDr1, come from this same object.
        pCta.CtaCte = ctacte
        vErr = pCta.LoadCtaCte(ID, Ttipocta)
        Select Case vErr
            ' An error is reported in a critical message box here, so callers see only the False
            ' result.
            Case ReturnErr
                MsgBox("Error al obtener los datos de la cuenta corriente", MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                Return (False)
            ' Not found returns True at once, so the limit conversion and the discount copy below
            ' do not run.
            Case ReturnVac
                Return (True)
            Case ReturnOk
                ' Mode "L" also needs credit data. Here a missing record is treated as an error,
                ' unlike the missing account case above.
                If modoctacte = "L" Then
                    vErr = pCta.LoadLimiteCredito(ID)
                    If vErr = ReturnErr Then
                        MsgBox("Error al obtener los datos de crédito de la cuenta corriente", MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                        Return (False)
                    End If
                    If vErr = ReturnVac Then
                        MsgBox("No existe la cuenta corriente", MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
                        Return (False)
                    End If
                End If
        End Select
        ' Conversion runs only when the limit has its own currency and that currency differs from
        ' ParamG.MonedaBase. The paridad found by BuscarParidad multiplies the limit in place.
        If ctacte.LimMoneda <> "" And ParamG.MonedaBase <> ctacte.LimMoneda Then
            ParamG.BuscarParidad(paramC, ctacte.LimMoneda, Documento.Fecha, paridad)
            ctacte.LimiteCredito = ctacte.LimiteCredito * paridad
        End If
        ' The account's four discount percentages replace any the document already had.
        Documento.PorcDr1 = ctacte.PorcDr1
        Documento.PorcDr2 = ctacte.PorcDr2
        Documento.PorcDr3 = ctacte.PorcDr3
        Documento.PorcDr4 = ctacte.PorcDr4
        Return (True)
    End Function
    ''' <summary>
    ''' Returns whatever LoadProdCtaCte reports for ID, with ctacte attached to the loader. No
    ''' message box is shown here.
    ''' </summary>
    Public Function LeerSiManejaProdCtacte(ByVal ID As String, ByVal ctacte As elvavelBLPOSCore.ElvavelCtaCte) As Boolean
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte, vOk As Boolean
        pCta.CtaCte = ctacte
        vOk = pCta.LoadProdCtaCte(ID)
        LeerSiManejaProdCtacte = vOk
    End Function

    ''' <summary>
    ''' Asks the data layer for the overdue days of ctacte, using ParamG.FechaContab and the current
    ''' document's type, number and date, and passes them back through diasm.
    ''' </summary>
    Public Function LeerDiasMora(ByVal ctacte As ElvavelCtaCte, ByRef diasm As Double) As Boolean
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        pCta.CtaCte = ctacte
        diasm = pCta.LoadDiasMora(ParamG.FechaContab, Documento.TipoDocto, Documento.Numero, ParamG.ModoCtaCte, ParamG.AuxCliente, Documento.Fecha)
    End Function
    ''' <summary>
    ''' Decides whether the account may take the current document on credit, and returns False with
    ''' the reason in MsgErrorInt. The checks run in this order: credit expiry, a positive limit,
    ''' the stored balance, the balance plus this document against the limit, and then overdue debt.
    ''' The first two checks read Me, while the limit comparison reads ctacte.LimiteCredito.
    ''' </summary>
    Public Function Check_Credito(ByVal IsUpdate As Boolean, ByVal fecha As Date, ByVal ctacte As ElvavelCtaCte, ByVal Modoctacte As String, ByVal auxcliente As Long, ByVal tipodocto As String, ByVal numero As String, ByVal documento As elvavelDocumento, ByVal MonedaBase As String, ByVal FormatMonedaBase As String) As Boolean
        Dim sMsg As String = ""
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        Dim dbl As Double, CreditoAFavor As Double, vOk As Boolean, pago As elvavelDocumentoP, vOkf As Char
        ' Any expiry date other than the sentinel that is earlier than fecha fails; an expiry
        ' equal to fecha still passes.
        If Me.VigenciaCredito <> CDate("01/01/1900") And Me.VigenciaCredito < fecha Then
            sMsg = "Crédito no vigente"
            MsgErrorInt = "Crédito no vigente"
            Return (False)
        End If
        ' A zero or negative limit fails before any balance is read.
        If Me.LimiteCredito <= 0 Then
            sMsg = "Sin crédito asignado"
            MsgErrorInt = "Sin crédito asignado"
            Return (False)
        End If
        pCta.CtaCte = Me
        ' dbl is handed to the data layer here and afterwards treated as the account's outstanding
        ' balance for Me.Id.
        vOkf = pCta.Check_Credito(Me.Id, Modoctacte, auxcliente, tipodocto, numero, dbl, ParamG.FechaContab)
        If vOkf = ReturnErr Then
            MsgErrorInt = "Error al obtener el saldo de la cuenta corriente"
            Return (False)
        End If

        ' The current document counts only when its payment type is not "T", its total is
        ' non-zero, FactorMonto plus FactorMontoProyectado is non-zero, and the account's Vigencia
        ' is not "A".
        If documento.Tipopago <> "T" And documento.calc.total <> 0 And (documento.FactorMonto + documento.FactorMontoProyectado) <> 0 And Me.Vigencia <> "A" Then
            ' Documento actual
            If documento.CurTipoDocto.Tipopago <> "N" Then
                ' When the document type's payment kind is not "N", only payments flagged
                ' CkeckCredito count, taken from all three payment lists. Each amount is converted
                ' with Paridad, rounded to whole units and multiplied by the combined factor.
                ' Example: MontoIngreso 100.4 at Paridad 10 with factors 1 and 0 gives 1004.
                CreditoAFavor = 0
                For Each pago In documento.Pagos
                    If pago.CkeckCredito = True Then
                        CreditoAFavor += Math.Round(pago.MontoIngreso * documento.Paridad, 0) * (documento.FactorMonto + documento.FactorMontoProyectado)
                    End If
                Next pago
                For Each pago In documento.PagosE
                    If pago.CkeckCredito = True Then
                        CreditoAFavor += Math.Round(pago.MontoIngreso * documento.Paridad, 0) * (documento.FactorMonto + documento.FactorMontoProyectado)
                    End If
                Next pago
                For Each pago In documento.PagosT
                    If pago.CkeckCredito = True Then
                        CreditoAFavor += Math.Round(pago.MontoIngreso * documento.Paridad, 0) * (documento.FactorMonto + documento.FactorMontoProyectado)
                    End If
                Next pago
            Else
                ' The whole document total counts here. Example: a total of 250 at Paridad 4 with
                ' FactorMonto -1 and no projected factor adds -1000 to the balance.
                CreditoAFavor = Math.Round(documento.calc.total * documento.Paridad, 0) * (documento.FactorMonto + documento.FactorMontoProyectado)
            End If
            ' Esta instruccion ajusta el monto por el tema de créditos parciales.
            If documento.FactorMontoProyectado <> 0 Then
                ' Only the unassigned share is kept. If Get_PorcentajeAsignado gives 25, an amount
                ' of 1000 becomes 750, rounded to whole units.
                CreditoAFavor = Math.Round(CreditoAFavor * (1 - ((Get_PorcentajeAsignado(documento) / 100))), 0)
            End If
            dbl = dbl + CreditoAFavor
        End If
        ' The excess is formatted with ParamG.FormatDecMonedaBase. For example, a balance of 1200
        ' against a limit of 1000 reports 200, with an extra line when the current document was
        ' included.
        If dbl > ctacte.LimiteCredito Then
            sMsg = "Límite de crédito excedido en " & Format(dbl - ctacte.LimiteCredito, ParamG.FormatDecMonedaBase)
            If CreditoAFavor <> 0 Then sMsg = sMsg & vbCrLf & "(incluyendo el documento actual)"
            MsgErrorInt = sMsg
            Return (False)
        End If

        ' Every earlier path that set sMsg has already returned, so sMsg is empty on reaching this
        ' point.
        If sMsg <> "" Then
            sMsg = sMsg & vbCrLf
        End If
        ' The overdue check runs only when there is a balance, RetrasoCredito is positive,
        ' auxcliente is set, and either the mode is not "L" or the account has a rut. When it
        ' runs and Check_retraso returns text, the result is False and that text becomes the message.
        If dbl > 0 And ctacte.RetrasoCredito > 0 And auxcliente > 0 And (Modoctacte <> "L" Or Len(ctacte.rut) <> 0) Then
            sMsg = sMsg & pCta.Check_retraso(Modoctacte, auxcliente, tipodocto, numero, documento.Fecha, MonedaBase, documento.Moneda, FormatMonedaBase, ParamG.FechaContab)
            If Len(sMsg) <> 0 Then
                MsgErrorInt = sMsg
                Return (False)
            End If
        End If
        ' Reached only with an empty sMsg, so the result here is True.
        Return (Len(sMsg) = 0)
    End Function
    ''' <summary>
    ''' Builds ColPendientes from the account's pending balances. With resumen it adds one
    ''' ElvavelCredResumen per run of consecutive rows sharing account and document type; otherwise
    ''' it adds one ElvavelDetalle per row. It may add a row for the current document and a total
    ''' row, and it passes the shown total back through SumSD. A failure while loading shows a
    ''' message box and returns False, while an exception while building rows is caught with no
    ''' action.
    ''' </summary>
    Public Function Check_Saldos(ByVal consolida As Boolean, ByVal resumen As Boolean, ByRef SumSD As Double) As Boolean
        Dim Credres As ElvavelCredResumen
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        Dim PagoActual As elvavelDocumentoP, CreditoAFavor As Double, vOk As Boolean
        Dim sCta As Date, Cred As ElvavelCredito, vDetalle As ElvavelDetalle, i As Integer
        Dim sMsg As String = "", SumSdVenc As Double, SumSdXVencer As Double
        Dim r As Integer, vCta As String, vId As String, vTipodoc As String, vNumero As String
        Dim vSaldo As Double, vDoctoSinNum As Integer, vAuxOSaldo As Long, wNumdoc As String
        Dim X As Integer, svenciempr As Double, SumSdAcumvencido As Double, MsgErr As String
        Dim vFilas As Integer, vSumSD As Double

        Dim xcliSaldo As String
        ' Both collections are rebuilt on every call, so results from an earlier call are
        ' discarded.
        ColPendientes = New Collection
        pCta.CtaCte = Me
        ' The value read through ConexionGL is passed on to Show_saldos as xcliSaldo.
        xcliSaldo = pCta.LoadCta_SaldoCliente(ConexionGL)
        Dim dblsaldocont As Double = 0
        ' vOkf matters only in the centraliza "S" branch below, where it decides whether the
        ' current-document step is called.
        Dim vOkf = pCta.LoadSaldoContab(ParamG.ModoCtaCte, ParamG.AuxCliente, Documento.TipoDocto, Documento.Numero, ParamG.FormatDecMonedaBase, Documento.CurTipoDocto.TipoCtaCte, dblsaldocont)
        Try
            ColPaso = New Collection
            ' consolida is forwarded here, and it later decides whether each row's empresa is
            ' filled in or left blank.
            pCta.Show_saldos(Me.Id, ParamG.ModoCtaCte, ParamG.AuxCliente, Documento.TipoDocto, Documento.Numero, vSumSD, xcliSaldo, consolida, ParamG.FechaContab)
            ds = pCta.ReturnDS
            ' Rows are built only when Show_saldos leaves a DataSet with at least one row in its
            ' first table; otherwise ColPaso stays empty and the loop below adds nothing.
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    vFilas = ds.Tables(0).Rows.Count
                    ' One empty ElvavelCredito per returned row is added before
                    ' CargarColeccionPendientes receives the collection.
                    For i = 1 To vFilas
                        Cred = New ElvavelCredito
                        ColPaso.Add(Cred)
                    Next i
                    pCta.CtaCte = Me
                    pCta.CargarColeccionPendientes(ds, ColPaso)
                End If
            End If
        Catch ex As Exception
            MsgErrorInt = "Error al obtener los saldos pendientes de la cuenta corriente"
            MsgBox(MsgErrorInt, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
            Return (False)
        End Try
        Try
            For i = 1 To ColPaso.Count
                ' ColPaso items are read late-bound as Object, so these member names must match
                ' the ElvavelCredito members at run time.
                vCta = ColPaso(i).cuenta
                vTipodoc = StrConv(ColPaso(i).tipodocto, VbStrConv.ProperCase)
                vNumero = ColPaso(i).numero
                vSaldo = ColPaso(i).saldo
                vAuxOSaldo = ColPaso(i).origen
                sCta = ColPaso(i).fechavcto
                MsgErr = ColPaso(i).codlegal
                ' When the due date is the sentinel and origen is non-zero, the document date is
                ' used as the due date. For origen 0 the sentinel stays, and because it is earlier
                ' than any document date the row counts as already due.
                If sCta = CDate("01/01/1900") And vAuxOSaldo <> 0 Then
                    sCta = ColPaso(i).fecha
                End If
                ' Account names are proper-cased only for origen 0 rows; for example, "caja
                ' general" becomes "Caja General".
                If vAuxOSaldo = 0 Then
                    vCta = StrConv(vCta, VbStrConv.ProperCase)
                End If
                ' SumSdVenc and SumSdXVencer split every row by whether its due date is before
                ' Documento.Fecha. A due date equal to the document date counts as not yet due.
                If resumen = True Then
                    If sCta < Documento.Fecha Then
                        SumSdVenc = SumSdVenc + vSaldo
                    Else
                        SumSdXVencer = SumSdXVencer + vSaldo
                    End If
                    ' Groups are consecutive only: a new summary row starts whenever the account
                    ' or type differs from the previous group, so the sequence A, B, A gives three
                    ' rows. X counts number changes within a group, so numbers 7, 7, 8 give 2
                    ' documents.
                    If r = 0 Then
                        r = r + 1
                        Credres = New ElvavelCredResumen
                        ColPendientes.Add(Credres)
                        If sCta < Documento.Fecha Then
                            svenciempr = 0
                            SumSdAcumvencido = vSaldo
                        Else
                            svenciempr = vSaldo
                            SumSdAcumvencido = 0
                        End If
                        X = 1
                        wNumdoc = vNumero
                        Credres.cuenta = vCta
                        Credres.tipodocto = vTipodoc
                    Else
                        If ColPendientes(r).cuenta <> vCta Or ColPendientes(r).tipodocto <> vTipodoc Then
                            r = r + 1
                            Credres = New ElvavelCredResumen
                            ColPendientes.Add(Credres)
                            If sCta < Documento.Fecha Then
                                svenciempr = 0
                                SumSdAcumvencido = vSaldo
                            Else
                                svenciempr = vSaldo
                                SumSdAcumvencido = 0
                            End If
                            X = 1
                            wNumdoc = vNumero
                            Credres.cuenta = vCta
                            Credres.tipodocto = vTipodoc
                        Else
                            If vNumero <> wNumdoc Then
                                X = X + 1
                                wNumdoc = vNumero
                            End If
                            If sCta < Documento.Fecha Then
                                SumSdAcumvencido = SumSdAcumvencido + vSaldo
                            Else
                                svenciempr = svenciempr + vSaldo
                            End If
                        End If
                    End If
                    ' The group's object is rewritten after every input row, so it shows the
                    ' running figures for the group so far.
                    Credres.Doctos = Format(X, "")
                    Credres.svencido = Format(SumSdAcumvencido, ParamG.FormatDecMonedaBase)
                    Credres.SVencer = Format(svenciempr, ParamG.FormatDecMonedaBase)
                    Credres.STotal = Format(SumSdAcumvencido + svenciempr, ParamG.FormatDecMonedaBase)
                    Credres.empresa = IIf(consolida = True, ColPaso(i).empresa, "")
                Else
                    ' In detail mode r counts ElvavelDetalle rows, one per input row.
                    r = r + 1
                    vDetalle = New ElvavelDetalle
                    ColPendientes.Add(vDetalle)
                    ' Origen 2 rows show the unassigned share after the number; for example, pasig
                    ' 30 gives "123 (70%)".
                    If vAuxOSaldo = 2 Then
                        vNumero = vNumero & " (" & Format(100 - ColPaso(i).pasig, "0") & "%)"
                    End If

                    vDetalle.empresa = IIf(consolida = True, ColPaso(i).empresa, "")
                    vDetalle.IdCtaCte = MsgErr
                    vDetalle.Cuenta = vCta
                    vDetalle.Tipodocto = vTipodoc
                    vDetalle.Nro = vNumero
                    vDetalle.FechaVcto = Format(sCta, "Short Date")
                    vDetalle.Saldo = Format(vSaldo, ParamG.FormatDecMonedaBase)
                    ' Only detail mode adds to vSumSD here. Summary mode replaces vSumSD with the
                    ' grand totals when the total row is built.
                    vSumSD = vSumSD + vSaldo
                End If
            Next i
            ' With centraliza "S", the current-document step runs only when LoadSaldoContab
            ' succeeded, and it receives an amount of 0, which adds no row. Otherwise the document
            ' is valued as in Check_Credito, but rounded to ParamG.DecimalesMonedaBase decimals
            ' instead of whole units.
            If Documento.centraliza = "S" Then
                If vOkf Then
                    MuestraGrillaSaldoContab(r, resumen, 0, vSumSD, SumSdXVencer)
                End If
            Else

                ' Documento actual
                If Documento.Tipopago <> "T" And Documento.calc.total <> 0 And (Documento.FactorMonto + Documento.FactorMontoProyectado) <> 0 And Documento.Vigencia <> "A" Then

                    sCta = IIf(Documento.FechaVcto = CDate("01/01/1900"), Documento.Fecha, Documento.FechaVcto)
                    CreditoAFavor = 0
                    If Documento.CurTipoDocto.Tipopago <> "N" Then
                        For Each PagoActual In Documento.Pagos
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                        For Each PagoActual In Documento.PagosE
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                        For Each PagoActual In Documento.PagosT
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                    Else
                        CreditoAFavor = Math.Round(Documento.calc.total * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)

                    End If
                    ' Row, SumSaldo and SumSaldoPorVencer are ByRef in the callee, so an added row
                    ' moves r, and its amount reaches vSumSD or SumSdXVencer before the total row
                    ' is built.
                    MuestraGrillaSaldoContab(r, resumen, CreditoAFavor, vSumSD, SumSdXVencer)
                End If

            End If
            ' The total row is added only when at least one row exists. In summary mode the total,
            ' due plus not yet due, also replaces vSumSD, so SumSD matches the shown total.
            If r > 0 Then
                r = r + 1
                If resumen = True Then
                    Credres = New ElvavelCredResumen
                    ColPendientes.Add(Credres)
                    Credres.cuenta = "*** TOTAL ***"
                    Credres.tipodocto = ""
                    Credres.SVencido = Format(SumSdVenc, ParamG.FormatDecMonedaBase)
                    Credres.SVencer = Format(SumSdXVencer, ParamG.FormatDecMonedaBase)
                    Credres.STotal = Format(SumSdVenc + SumSdXVencer, ParamG.FormatDecMonedaBase)
                    vSumSD = SumSdVenc + SumSdXVencer
                Else
                    vDetalle = New ElvavelDetalle
                    ColPendientes.Add(vDetalle)
                    vDetalle.Cuenta = "*** TOTAL ***"
                    vDetalle.Saldo = Format(vSumSD, ParamG.FormatDecMonedaBase)
                End If
            End If
        Catch ex As Exception

        End Try
        ' SumSD is set even after a caught exception, and then holds whatever vSumSD had reached.
        SumSD = vSumSD
    End Function
    ''' <summary>
    ''' Replaces DtGrPendientes and DtGrPendientesD with the first tables of the DataSets produced
    ''' by LlenadoDTR and LlenadoDTD. ReturnDS is read right after each fill, so each read must
    ''' follow its own fill. The local ds hides the class field, which keeps its value, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function EstructuraDTS()
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        DtGrPendientes = New DataTable
        pCta.CtaCte = Me
        pCta.LlenadoDTR()
        Dim ds As DataSet = pCta.ReturnDS
        DtGrPendientes = ds.Tables(0)
        pCta.LlenadoDTD()
        ds = pCta.ReturnDS
        DtGrPendientesD = ds.Tables(0)
        Return Nothing
    End Function
    ''' <summary>
    ''' Uses the same grouping, current-document handling and totals as Check_Saldos, but writes
    ''' table rows instead of objects. Summary columns are 0 empresa, 1 account, 2 type, 3 document
    ''' count, 4 due, 5 not yet due and 6 total. Detail columns are 0 empresa, 1 codlegal, 2
    ''' account, 3 type, 4 number, 5 due date and 6 saldo.
    ''' </summary>
    Public Function Check_SaldosD(ByVal consolida As Boolean, ByVal resumen As Boolean, ByRef SumSD As Double) As Boolean
        Dim Credres As ElvavelCredResumen
        Dim pCta As New zennoTec.elvavelPOSDA_Ctacte
        Dim PagoActual As elvavelDocumentoP, CreditoAFavor As Double, vOk As Boolean
        Dim sCta As Date, Cred As ElvavelCredito, vDetalle As ElvavelDetalle, i As Integer
        Dim sMsg As String = "", SumSdVenc As Double, SumSdXVencer As Double
        Dim r As Integer, vCta As String, vId As String, vTipodoc As String, vNumero As String
        Dim vSaldo As Double, vDoctoSinNum As Integer, vAuxOSaldo As Long, wNumdoc As String
        Dim X As Integer, svenciempr As Double, SumSdAcumvencido As Double, MsgErr As String
        Dim vFilas As Integer, vSumSD As Double

        Dim xcliSaldo As String
        ' The tables must be rebuilt first, because rows are addressed as Rows(r - 1), which
        ' assumes r equals the row count counted from an empty table.
        EstructuraDTS()
        ColPendientes = New Collection
        pCta.CtaCte = Me

        xcliSaldo = pCta.LoadCta_SaldoCliente(ConexionGL)
        Dim dblsaldocont As Double = 0
        Dim vOkf = pCta.LoadSaldoContab(ParamG.ModoCtaCte, ParamG.AuxCliente, Documento.TipoDocto, Documento.Numero, ParamG.FormatDecMonedaBase, Documento.CurTipoDocto.TipoCtaCte, dblsaldocont)
        Try
            ColPaso = New Collection
            pCta.Show_saldos(Me.Id, ParamG.ModoCtaCte, ParamG.AuxCliente, Documento.TipoDocto, Documento.Numero, vSumSD, xcliSaldo, consolida, ParamG.FechaContab)
            ds = pCta.ReturnDS
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    vFilas = ds.Tables(0).Rows.Count
                    For i = 1 To vFilas
                        Cred = New ElvavelCredito
                        ColPaso.Add(Cred)
                    Next i
                    pCta.CtaCte = Me
                    pCta.CargarColeccionPendientes(ds, ColPaso)
                End If
            End If
        Catch ex As Exception
            MsgErrorInt = "Error al obtener los saldos pendientes de la cuenta corriente"
            MsgBox(MsgErrorInt, MsgBoxStyle.Critical, "Ingreso de movimientos de venta")
            Return (False)
        End Try
        Try
            For i = 1 To ColPaso.Count
                vCta = ColPaso(i).cuenta
                vTipodoc = StrConv(ColPaso(i).tipodocto, VbStrConv.ProperCase)
                vNumero = ColPaso(i).numero
                vSaldo = ColPaso(i).saldo
                vAuxOSaldo = ColPaso(i).origen
                sCta = ColPaso(i).fechavcto
                MsgErr = ColPaso(i).codlegal
                If sCta = CDate("01/01/1900") And vAuxOSaldo <> 0 Then
                    sCta = ColPaso(i).fecha
                End If
                If vAuxOSaldo = 0 Then
                    vCta = StrConv(vCta, VbStrConv.ProperCase)
                End If
                If resumen = True Then
                    If sCta < Documento.Fecha Then
                        SumSdVenc = SumSdVenc + vSaldo
                    Else
                        SumSdXVencer = SumSdXVencer + vSaldo
                    End If
                    If r = 0 Then
                        r = r + 1
                        ' colit(6) has seven slots, one for each column from 0 to 6, so Rows.Add
                        ' creates an empty row that is then filled by index.
                        Dim colit(6) As String
                        DtGrPendientes.Rows.Add(colit)
                        If sCta < Documento.Fecha Then
                            svenciempr = 0
                            SumSdAcumvencido = vSaldo
                        Else
                            svenciempr = vSaldo
                            SumSdAcumvencido = 0
                        End If
                        X = 1
                        wNumdoc = vNumero
                        DtGrPendientes.Rows(r - 1)(1) = vCta
                        DtGrPendientes.Rows(r - 1)(2) = vTipodoc
                    Else
                        ' The comparison reads back the last summary row, so grouping depends on
                        ' consecutive rows sharing account and type, as in Check_Saldos.
                        If DtGrPendientes.Rows(r - 1)(1) <> vCta Or DtGrPendientes.Rows(r - 1)(2) <> vTipodoc Then
                            r = r + 1
                            Dim colit(6) As String
                            DtGrPendientes.Rows.Add(colit)
                            If sCta < Documento.Fecha Then
                                svenciempr = 0
                                SumSdAcumvencido = vSaldo
                            Else
                                svenciempr = vSaldo
                                SumSdAcumvencido = 0
                            End If
                            X = 1
                            wNumdoc = vNumero
                            DtGrPendientes.Rows(r - 1)(1) = vCta
                            DtGrPendientes.Rows(r - 1)(2) = vTipodoc
                        Else
                            If vNumero <> wNumdoc Then
                                X = X + 1
                                wNumdoc = vNumero
                            End If
                            If sCta < Documento.Fecha Then
                                SumSdAcumvencido = SumSdAcumvencido + vSaldo
                            Else
                                svenciempr = svenciempr + vSaldo
                            End If
                        End If
                    End If
                    DtGrPendientes.Rows(r - 1)(3) = Format(X, "")
                    DtGrPendientes.Rows(r - 1)(4) = Format(SumSdAcumvencido, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(r - 1)(5) = Format(svenciempr, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(r - 1)(6) = Format(SumSdAcumvencido + svenciempr, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(r - 1)(0) = IIf(consolida = True, ColPaso(i).empresa, "")
                Else
                    ' In detail mode r tracks the row count of DtGrPendientesD, and DtGrPendientes
                    ' receives no rows.
                    r = r + 1
                    Dim colit(6) As String
                    DtGrPendientesD.Rows.Add(colit)

                    If vAuxOSaldo = 2 Then
                        vNumero = vNumero & " (" & Format(100 - ColPaso(i).pasig, "0") & "%)"
                    End If

                    DtGrPendientesD.Rows(r - 1)(0) = IIf(consolida = True, ColPaso(i).empresa, "")
                    DtGrPendientesD.Rows(r - 1)(1) = MsgErr
                    DtGrPendientesD.Rows(r - 1)(2) = vCta
                    DtGrPendientesD.Rows(r - 1)(3) = vTipodoc
                    DtGrPendientesD.Rows(r - 1)(4) = vNumero
                    DtGrPendientesD.Rows(r - 1)(5) = Format(sCta, "Short Date")
                    DtGrPendientesD.Rows(r - 1)(6) = Format(vSaldo, ParamG.FormatDecMonedaBase)
                    vSumSD = vSumSD + vSaldo
                End If
            Next i
            ' The same rules apply as in Check_Saldos: the centraliza "S" branch passes 0, so it
            ' produces no current-document row.
            If Documento.centraliza = "S" Then
                If vOkf Then
                    MuestraGrillaSaldoContabD(r, resumen, 0, vSumSD, SumSdXVencer)
                End If
            Else

                ' Documento actual
                If Documento.Tipopago <> "T" And Documento.calc.total <> 0 And (Documento.FactorMonto + Documento.FactorMontoProyectado) <> 0 And Documento.Vigencia <> "A" Then

                    sCta = IIf(Documento.FechaVcto = CDate("01/01/1900"), Documento.Fecha, Documento.FechaVcto)
                    CreditoAFavor = 0
                    If Documento.CurTipoDocto.Tipopago <> "N" Then
                        For Each PagoActual In Documento.Pagos
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                        For Each PagoActual In Documento.PagosE
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                        For Each PagoActual In Documento.PagosT
                            If PagoActual.CkeckCredito = True Then
                                CreditoAFavor = CreditoAFavor + Math.Round(PagoActual.MontoIngreso * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)
                            End If
                        Next PagoActual
                    Else
                        CreditoAFavor = Math.Round(Documento.calc.total * Documento.Paridad, (ParamG.DecimalesMonedaBase)) * (Documento.FactorMonto + Documento.FactorMontoProyectado)

                    End If

                    ' Row is incremented inside the callee, which keeps r equal to the row count
                    ' of the table being filled.
                    MuestraGrillaSaldoContabD(r, resumen, CreditoAFavor, vSumSD, SumSdXVencer)
                End If

            End If
            ' Column 3 of the summary total row is left empty, and the detail total row fills only
            ' columns 1 and 6.
            If r > 0 Then
                r = r + 1
                If resumen = True Then
                    Dim colit(6) As String
                    DtGrPendientes.Rows.Add(colit)
                    DtGrPendientes.Rows(r - 1)(1) = "*** TOTAL ***"
                    DtGrPendientes.Rows(r - 1)(2) = ""
                    DtGrPendientes.Rows(r - 1)(4) = Format(SumSdVenc, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(r - 1)(5) = Format(SumSdXVencer, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(r - 1)(6) = Format(SumSdVenc + SumSdXVencer, ParamG.FormatDecMonedaBase)
                    vSumSD = SumSdVenc + SumSdXVencer
                Else
                    Dim colit(6) As String
                    DtGrPendientesD.Rows.Add(colit)
                    DtGrPendientesD.Rows(r - 1)(1) = "*** TOTAL ***"
                    DtGrPendientesD.Rows(r - 1)(6) = Format(vSumSD, ParamG.FormatDecMonedaBase)
                End If
            End If
        Catch ex As Exception

        End Try
        ' As in Check_Saldos, SumSD receives vSumSD even when the row building above stopped on an
        ' exception.
        SumSD = vSumSD
    End Function
    ''' <summary>
    ''' Adds a row for the current document to ColPendientes when its credit amount is non-zero. It
    ''' increments the caller's Row and adds the amount to SumSaldoPorVencer in summary mode or to
    ''' SumSaldo in detail mode. The amount is always booked as not yet due. With a projected factor
    ''' only the unassigned share is kept; for example, wSaldo 1000 with 25 percent assigned becomes
    ''' 750 and is written back to the caller.
    ''' </summary>
    Private Sub MuestraGrillaSaldoContab(Optional ByRef Row As Long = 0, Optional ByVal ISRESUMEN As Boolean = True, Optional ByRef wSaldo As Double = 0, Optional ByRef SumSaldo As Double = 0, Optional ByRef SumSaldoPorVencer As Double = 0)
        Dim Credns As ElvavelCredito, Credres As ElvavelCredResumen, Detalle As ElvavelDetalle, dblP As Double
        With Documento
            ' The detail row's due date is FechaVcto, or the document date when FechaVcto holds
            ' the sentinel.
            Dim fechapago As Date = IIf(.FechaVcto = #01/01/1900#, .Fecha, .FechaVcto)
            If .FactorMontoProyectado <> 0 Then
                dblP = Get_PorcentajeAsignado(Documento)
                wSaldo = Math.Round(wSaldo * (1 - ((dblP / 100))), ParamG.DecimalesMonedaBase)
            End If
            If wSaldo <> 0 Then
                Row = Row + 1
                If ISRESUMEN Then
                    Credres = New ElvavelCredResumen
                    ColPendientes.Add(Credres)
                    Credres.cuenta = "(Este Documento)"
                    Credres.tipodocto = StrConv(.TipoDocto, VbStrConv.ProperCase)
                    Credres.Doctos = Format(1, "")
                    Credres.SVencido = Format(0, ParamG.FormatDecMonedaBase)
                    Credres.SVencer = Format(wSaldo, ParamG.FormatDecMonedaBase)
                    Credres.STotal = Format(wSaldo, ParamG.FormatDecMonedaBase)
                    SumSaldoPorVencer = SumSaldoPorVencer + wSaldo
                Else
                    Detalle = New ElvavelDetalle
                    ColPendientes.Add(Detalle)
                    Detalle.Cuenta = "(Este Documento)"
                    Detalle.Tipodocto = StrConv(.TipoDocto, VbStrConv.ProperCase)
                    ' The suffix shows the unassigned share; for example, 25 assigned gives "
                    ' (75%)". dblP is computed only when FactorMontoProyectado is non-zero, which
                    ' is the same condition tested here.
                    Detalle.Nro = .Numero & IIf(.FactorMontoProyectado = 0, "", " (" & Format(100 - dblP, "0") & "%)")
                    Detalle.FechaVcto = Format(fechapago, "Short Date")
                    Detalle.Saldo = Format(wSaldo, ParamG.FormatDecMonedaBase)
                    SumSaldo = SumSaldo + wSaldo
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same steps as MuestraGrillaSaldoContab, but writes into DtGrPendientes or DtGrPendientesD,
    ''' using the caller's Row, after it is incremented, as the one-based row number.
    ''' </summary>
    Private Sub MuestraGrillaSaldoContabD(Optional ByRef Row As Long = 0, Optional ByVal ISRESUMEN As Boolean = True, Optional ByRef wSaldo As Double = 0, Optional ByRef SumSaldo As Double = 0, Optional ByRef SumSaldoPorVencer As Double = 0)
        Dim Credns As ElvavelCredito, Credres As ElvavelCredResumen, Detalle As ElvavelDetalle, dblP As Double

        With Documento
            Dim fechapago As Date = IIf(.FechaVcto = #01/01/1900#, .Fecha, .FechaVcto)
            If .FactorMontoProyectado <> 0 Then
                dblP = Get_PorcentajeAsignado(Documento)
                wSaldo = Math.Round(wSaldo * (1 - ((dblP / 100))), ParamG.DecimalesMonedaBase)
            End If
            If wSaldo <> 0 Then
                Row = Row + 1
                If ISRESUMEN Then
                    Dim colit(6) As String
                    DtGrPendientes.Rows.Add(colit)
                    DtGrPendientes.Rows(Row - 1)(1) = "(Este Documento)"
                    DtGrPendientes.Rows(Row - 1)(2) = StrConv(.TipoDocto, VbStrConv.ProperCase)
                    DtGrPendientes.Rows(Row - 1)(3) = Format(1, "")
                    DtGrPendientes.Rows(Row - 1)(4) = Format(0, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(Row - 1)(5) = Format(wSaldo, ParamG.FormatDecMonedaBase)
                    DtGrPendientes.Rows(Row - 1)(6) = Format(wSaldo, ParamG.FormatDecMonedaBase)
                    SumSaldoPorVencer = SumSaldoPorVencer + wSaldo
                Else
                    Dim colit(6) As String
                    DtGrPendientesD.Rows.Add(colit)

                    ' Columns 0 and 1 stay empty in this detail row.
                    DtGrPendientesD.Rows(Row - 1)(2) = "(Este Documento)"
                    DtGrPendientesD.Rows(Row - 1)(3) = StrConv(.TipoDocto, VbStrConv.ProperCase)
                    DtGrPendientesD.Rows(Row - 1)(4) = .Numero & IIf(.FactorMontoProyectado = 0, "", " (" & Format(100 - dblP, "0") & "%)")
                    DtGrPendientesD.Rows(Row - 1)(5) = Format(fechapago, "Short Date")
                    DtGrPendientesD.Rows(Row - 1)(6) = Format(wSaldo, ParamG.FormatDecMonedaBase)

                    SumSaldo = SumSaldo + wSaldo
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns the assigned share of the document's net amount, as a percentage rounded to one
    ''' decimal. Each product line with a non-zero quantity adds CantidadAsignada divided by
    ''' Cantidad of its NetoIngreso. Example: a line of net 100 with 2 of 4 assigned and a line of
    ''' net 100 with none assigned give 50 out of a net of 200, so 25.0. The result is 0 when
    ''' Count_Post is 0 or the net is 0.
    ''' </summary>
    Public Function Get_PorcentajeAsignado(ByVal documento As elvavelDocumento) As Double
        ' Under On Error Resume Next, a failing statement is skipped and execution continues, so
        ' an error gives a partial or zero result instead of raising.
        On Error Resume Next
        Dim Det As elvavelDocumentoD

        Get_PorcentajeAsignado = 0
        If documento.Count_Post = 0 Then Exit Function
        If documento.calc.Neto <> 0 Then
            Dim dblMnto As Double = 0
            For Each Det In documento.Productos
                With Det
                    ' Lines flagged SysProductosNull and lines with zero quantity are skipped, and
                    ' the zero check also keeps the division defined.
                    If (Not .SysProductosNull) Then
                        If .Cantidad <> 0 Then
                            dblMnto = dblMnto + ((.CantidadAsignada / .Cantidad) * .NetoIngreso)
                        End If
                    End If
                End With
            Next
            Get_PorcentajeAsignado = Math.Round(((dblMnto / documento.calc.Neto) * 100), 1)
        End If
    End Function


End Class
End Namespace
