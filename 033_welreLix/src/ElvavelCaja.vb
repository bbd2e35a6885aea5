' Holds one point-of-sale cash register's settings and the open-register entries read for it.
' ElvavelCaja exposes its settings through IAperturaCaja properties and public fields.
' LeerCajasAbiertas asks an elvavelPOSDA_Cajas object for a DataSet and fills BDCajaPos with one
' ElvavelCajaAbierta per row of its first table. It then sets SwTrabajaConImpresoraF from those
' entries. The fiscal printer's port, speed, code and serial are read from per-user VB registry
' settings under the application name "Raltaren\Comercial". ElvavelCajaAbierta holds one
' open-register entry; the remaining classes only carry credit and detail values.
Imports System
Imports zennoTec
Imports System.Data.SqlClient
Imports brimeMex
Imports Microsoft.VisualBasic
Imports welreLix.talvoTra

Public Class ElvavelCaja
    Implements brimeMex.brimeMex.IAperturaCaja
    ''' <summary>
    ''' These Collection fields start as Nothing, so each must be assigned before it is used.
    ''' BodegasCaja is the only Collection field created with the object.
    ''' </summary>
    Public DocumentosCaja As Collection
    Public VendedoresCaja As Collection
    Public CondPagoCaja As Collection
    Public ListaPrecioCaja As Collection
    Public ListaPrecioCajaVigente As Collection
    ''' <summary>
    ''' Shadows has nothing to hide here because the class inherits only Object. Each property just
    ''' wraps a private backing field to satisfy IAperturaCaja. LeerCajasAbiertas replaces this
    ''' collection, and TrabajaConImpresoraFiscal reads its entries by 1-based index.
    ''' </summary>
    Shadows Property BDCajaPos() As Collection Implements brimeMex.brimeMex.IAperturaCaja.BDCajaPos
        Get
            Return pBDCajaPos
        End Get
        Set(ByVal Value As Collection)
            pBDCajaPos = Value
        End Set
    End Property
    Shadows Property ConexionGL() As SqlConnection Implements brimeMex.brimeMex.IAperturaCaja.ConexionGL
        Get
            Return pConexionGL
        End Get
        Set(ByVal Value As SqlConnection)
            pConexionGL = Value
        End Set
    End Property
    Shadows Property Empresa() As String Implements brimeMex.brimeMex.IAperturaCaja.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal Value As String)
            pEmpresa = Value
        End Set
    End Property
    Shadows Property StrConexion() As String Implements brimeMex.brimeMex.IAperturaCaja.StrConexion
        Get
            Return pStrConexion
        End Get
        Set(ByVal Value As String)
            pStrConexion = Value
        End Set
    End Property
    Shadows Property CodImpFiscalRI() As String Implements brimeMex.brimeMex.IAperturaCaja.CodImpFiscalRI
        Get
            Return pCodImpFiscalRI
        End Get
        Set(ByVal Value As String)
            pCodImpFiscalRI = Value
        End Set
    End Property
    Shadows Property SerieIFiscalRI() As String Implements brimeMex.brimeMex.IAperturaCaja.SerieIFiscalRI
        Get
            Return pSerieIFiscalRI
        End Get
        Set(ByVal Value As String)
            pSerieIFiscalRI = Value
        End Set
    End Property
    Shadows Property Usuario() As String Implements brimeMex.brimeMex.IAperturaCaja.Usuario
        Get
            Return pUsuario
        End Get
        Set(ByVal Value As String)
            pUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing fields for the interface properties above; they stay Nothing until a caller sets
    ''' them.
    ''' </summary>
    Private pBDCajaPos As Collection
    Private pEmpresa As String
    Private pStrConexion As String
    Private pConexionGL As SqlConnection

    Public caja As String
    Public DescripcionC As String
    Public LocalC As String
    Public BodegaC As String
    Public UtilizaLista As Boolean
    Public ListaPrecioC As String
    Public ImprimeCheque As String
    Public ImpresoraCheques As String
    Public UtilizaVendedor As Boolean
    Public UtilizaDescuentos As Boolean
    Public Online As String
    Public Multimoneda As Boolean
    Public ACorrelativo As Double
    Public Abierta As String
    Public PStockN As Boolean
    Public PmaxLP As Boolean
    Public PDoctos As Boolean

    Public Boleta As Collection
    ''' <summary>
    ''' Fields declared without a type, such as this one, are Object and can hold any value.
    ''' </summary>
    Public Imp_Boleta
    Public Factura
    Public Imp_Factura
    Public Cotizacion
    Public Imp_Cotizacion
    Public Devolucion
    Public Imp_Devolucion
    Public NotaVenta
    Public Imp_NotaVenta
    Public CentroCosto As String
    Public Vendedor As String
    Public Zona As String
    Public Analisis As String
    Public Analisis1 As String
    Public Analisis2 As String
    Public Analisis3 As String
    Public Analisis4 As String
    Public Analisis5 As String
    Public Analisis6 As String
    Public Analisis7 As String
    Public Analisis8 As String
    Public Analisis9 As String
    Public Analisis10 As String
    Public Analisis11 As String
    Public Analisis12 As String
    Public Analisis13 As String
    Public Analisis14 As String
    Public Analisis15 As String
    Public Analisis16 As String
    Public Analisis17 As String
    Public Analisis18 As String
    Public Analisis19 As String
    Public Analisis20 As String
    Public Analisis21 As String
    Public Analisis22 As String
    Public Analisis23 As String
    Public Analisis24 As String
    Public Analisis25 As String
    Public Analisis26 As String
    Public Analisis27 As String
    Public Analisis28 As String
    Public Analisis29 As String
    Public Analisis30 As String
    Public Analisis31 As String
    Public Analisis32 As String
    Public Analisis33 As String
    Public Analisis34 As String
    Public Analisis35 As String
    Public Analisis36 As String
    Public Analisis37 As String
    Public Analisis38 As String
    Public Analisis39 As String
    Public Analisis40 As String
    Public Analisis41 As String
    Public Analisis42 As String
    Public Analisis43 As String
    Public Analisis44 As String
    Public Analisis45 As String
    Public Analisis46 As String
    Public Analisis47 As String
    Public Analisis48 As String
    Public Analisis49 As String
    Public Analisis50 As String
    Public Analisis51 As String
    Public Analisis52 As String
    Public Analisis53 As String
    Public Analisis54 As String
    Public Analisis55 As String
    Public Analisis56 As String
    Public Analisis57 As String
    Public Analisis58 As String
    Public Analisis59 As String
    Public Analisis60 As String
    Public Tipo As String
    Public condpago As String
    Public TipoDoctoDef As String
    Public FechaApertura As Date
    Public HoraApertura As String
    Public IdMov As Double
    Public Donacion As Boolean
    Public SubContratoSucusal As Integer
    Public SerieCaja As String

    ''' <summary>
    ''' Created with the object, so callers can add to it at once without assigning a Collection
    ''' first.
    ''' </summary>
    Public BodegasCaja As Collection = New Collection()
    Public CajaIF As String
    Public SwInicioFiscal As Boolean
    Public ConservaFechaA As String
    Public BoletaF
    Public SerieIF As String
    Dim pCodImpFiscalRI As String
    Dim pSerieIFiscalRI As String
    Dim pUsuario As String

    ''' <summary>
    ''' Set by LeerCajasAbiertas on the instance the method is called on, which may differ from the
    ''' instance passed to it.
    ''' </summary>
    Public SwTrabajaConImpresoraF As Boolean
    ''' <summary>
    ''' Holds 0 to 3 after LeerPuertoVelocidadImpresoraF maps "Com1" to "Com4". For any other port
    ''' text it keeps its previous value.
    ''' </summary>
    Public PuertoIF As Long
    Public VelocidadIf As Long
    Public ImpresoraFenRegistro As String
    Public SerialFenRegistro As String
    Public TipoPagoCheque As String
    Public TipoPagoTarjeta As String
    Public TipoPagoEfectivo As String

    ''' <summary>
    ''' The parameter caja hides the String field of the same name, so every step works on the
    ''' passed object. The DataSet from ReturnDS must have at least one table, or the count step
    ''' throws.
    ''' </summary>
    Public Sub LeerCajasAbiertas(ByVal caja As ElvavelCaja)
        Dim c As ElvavelCajaAbierta
        Dim pCajas As New elvavelPOSDA_Cajas
        Dim DScaja As DataSet

        Dim n As Integer
        pCajas.Caja = caja

        pCajas.LeerCajasAbiertas()
        DScaja = pCajas.ReturnDS

        caja.BDCajaPos = New Collection
        ' The row count sets the number of ElvavelCajaAbierta entries created. For example, 3 rows
        ' give BDCajaPos.Item(1) to Item(3).
        n = DScaja.Tables(0).Rows.Count

        ' Collection indexes start at 1. One empty ElvavelCajaAbierta is added for each row of
        ' the first table before the DataSet goes to CargarColeccionCajasAbiertas. Zero rows leave
        ' the collection empty.
        For i As Integer = 1 To n
            c = New ElvavelCajaAbierta
            caja.BDCajaPos.Add(c)
        Next

        ' The DataSet is passed back with the placeholders in place, so
        ' CargarColeccionCajasAbiertas works on the collection just built.
        pCajas.Caja = caja
        pCajas.CargarColeccionCajasAbiertas(DScaja)
        ' Runs after the collection is loaded, because the check reads the printer values stored
        ' in its entries.
        SwTrabajaConImpresoraF = TrabajaConImpresoraFiscal(caja)
    End Sub

    Public Sub LeerCajaEnProceso(ByVal caja As String)

    End Sub

    ''' <summary>
    ''' Returns True as soon as any open-register entry has both a fiscal printer code and a serial.
    ''' An empty collection returns False.
    ''' </summary>
    Private Function TrabajaConImpresoraFiscal(ByVal caja As ElvavelCaja) As Boolean
        Dim n As Integer = caja.BDCajaPos.Count

        For i As Integer = 1 To n
            ' The entries are reached through late binding on Collection, so the member names are
            ' resolved at run time. Nothing compares equal to "", so a property that was never set
            ' counts as empty. For example, with entries ("A", "") and ("B", "77"), the first
            ' fails and the second returns True.
            If caja.BDCajaPos.Item(i).impresorafiscal <> "" And caja.BDCajaPos.Item(i).serialimpfiscal <> "" Then
                Return True
            End If
        Next

        ' Reached when no entry has both values, including when the collection has zero entries.
        Return False
    End Function

    ''' <summary>
    ''' Loads VelocidadIf and PuertoIF from the registry and shows a warning for the first missing
    ''' value. Speed is checked before port, so a missing speed stops the method before the port is
    ''' read.
    ''' </summary>
    Public Function LeerPuertoVelocidadImpresoraF() As Boolean
        Dim puerto As String

        ' Val turns an empty or non-numeric setting into 0, and 0 is then rejected. Leading digits
        ' are kept, so "9600x" gives 9600.
        VelocidadIf = GetVelocidadImp()

        If VelocidadIf = 0 Then
            MsgBox("Debe configurar velocidad de puerto para impresora fiscal" & vbCrLf & "en Mantenedor de Impresora Fiscal", MsgBoxStyle.Exclamation)
            Return False
        End If

        puerto = GetPuertoImp()

        ' A non-empty port that is not one of the four names below still reaches Return True, with
        ' PuertoIF unchanged.
        If puerto <> "" Then
            ' The "Com" names map to zero-based numbers: Com1 gives 0 and Com4 gives 3.
            If puerto = "Com1" Then
                PuertoIF = 0
            End If

            If puerto = "Com2" Then
                PuertoIF = 1
            End If

            If puerto = "Com3" Then
                PuertoIF = 2
            End If

            If puerto = "Com4" Then
                PuertoIF = 3
            End If

        Else
            MsgBox("Debe configurar puerto para impresora fiscal", MsgBoxStyle.Exclamation)
            Return False
        End If

        ' True means a non-zero speed and a non-empty port were both found.
        Return True
    End Function

    ''' <summary>
    ''' GetSetting returns the "" default when the key is missing, and this method turns that into
    ''' 0.
    ''' </summary>
    Public Function GetVelocidadImp() As Integer
        Return CInt(Val(GetSetting("Raltaren\" & Trim("Comercial"), "VelocidadIF", "CFG.Velocidad", "")))
    End Function

    Public Function GetPuertoImp() As String
        ' Reads section "PuertoIF", key "CFG.Puerto"; "" means no port is configured.
        Return GetSetting("Raltaren\" & Trim("Comercial"), "PuertoIF", "CFG.Puerto", "")
    End Function

    Public Function GetDatosImpRegistro() As Boolean
        ' Both values are stored in fields whatever the result, so SerialFenRegistro can be ""
        ' even when the method returns True.
        ImpresoraFenRegistro = GetSetting("Raltaren\" & Trim("Comercial"), "ImpresoraF", "CodImpresora", "")
        SerialFenRegistro = GetSetting("Raltaren\" & Trim("Comercial"), "ImpresoraF", "SerialImpresora", "")

        ' The result depends only on the printer code; an empty serial does not change it.
        If ImpresoraFenRegistro = "" Then
            Return False
        Else
            Return True
        End If
    End Function

End Class

''' <summary>
''' One open register as loaded into ElvavelCaja.BDCajaPos. Each property only wraps its private
''' field to implement ICajasAbiertas.
''' </summary>
Public Class ElvavelCajaAbierta
    Implements brimeMex.brimeMex.ICajasAbiertas

    Shadows Property Caja() As String Implements brimeMex.brimeMex.ICajasAbiertas.Caja
        Get
            Return pcaja
        End Get
        Set(ByVal Value As String)
            pcaja = Value
        End Set
    End Property
    Shadows Property FechaApertura() As Date Implements brimeMex.brimeMex.ICajasAbiertas.FechaApertura
        Get
            Return pFechaApertura
        End Get
        Set(ByVal Value As Date)
            pFechaApertura = Value
        End Set
    End Property
    Shadows Property HoraApertura() As String Implements brimeMex.brimeMex.ICajasAbiertas.HoraApertura
        Get
            Return pHoraApertura
        End Get
        Set(ByVal Value As String)
            pHoraApertura = Value
        End Set
    End Property
    Shadows Property SubContratoGalnodorLocal() As String Implements brimeMex.brimeMex.ICajasAbiertas.SubContratoGalnodorLocal
        Get
            Return pSubcontratoGalnodorLocal
        End Get
        Set(ByVal Value As String)
            pSubcontratoGalnodorLocal = Value
        End Set
    End Property
    Shadows Property IDApertura() As Int64 Implements brimeMex.brimeMex.ICajasAbiertas.IDApertura
        Get
            Return pIdApertura
        End Get
        Set(ByVal Value As Int64)
            pIdApertura = Value
        End Set
    End Property

    ''' <summary>
    ''' This value and SerialImpFiscal must both be non-empty for TrabajaConImpresoraFiscal to
    ''' report fiscal-printer use.
    ''' </summary>
    Shadows Property ImpresoraFiscal() As String Implements brimeMex.brimeMex.ICajasAbiertas.ImpresoraFiscal
        Get
            Return pImpresoraFiscal
        End Get
        Set(ByVal Value As String)
            pImpresoraFiscal = Value
        End Set
    End Property
    Shadows Property SerialImpFiscal() As String Implements brimeMex.brimeMex.ICajasAbiertas.SerialImpFiscal
        Get
            Return pSerialImpFiscal
        End Get
        Set(ByVal Value As String)
            pSerialImpFiscal = Value
        End Set
    End Property

    Dim pcaja As String
    Dim pFechaApertura As Date
    Dim pHoraApertura As String
    Dim CajasAbiertas As Collection
    Dim pSubcontratoGalnodorLocal As String
    Dim pIdApertura As Int64
    Dim pImpresoraFiscal As String
    Dim pSerialImpFiscal As String
End Class

''' <summary>
''' One customer credit document with its balance and due date. Its properties implement those of
''' ICreditos.
''' </summary>
Public Class ElvavelCredito
    Implements brimeMex.brimeMex.ICreditos

    Shadows Property Codlegal() As String Implements brimeMex.brimeMex.ICreditos.Codlegal
        Get
            Return pCodlegal
        End Get
        Set(ByVal Value As String)
            pCodlegal = Value
        End Set
    End Property
    Shadows Property Cuenta() As String Implements brimeMex.brimeMex.ICreditos.Cuenta
        Get
            Return pCuenta
        End Get
        Set(ByVal Value As String)
            pCuenta = Value
        End Set
    End Property
    Shadows Property Empresa() As String Implements brimeMex.brimeMex.ICreditos.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal Value As String)
            pEmpresa = Value
        End Set
    End Property
    Shadows Property Fecha() As Date Implements brimeMex.brimeMex.ICreditos.Fecha
        Get
            Return pFecha
        End Get
        Set(ByVal Value As Date)
            pFecha = Value
        End Set
    End Property
    Shadows Property fechaVcto() As Date Implements brimeMex.brimeMex.ICreditos.fechaVcto
        Get
            Return pfechaVcto
        End Get
        Set(ByVal Value As Date)
            pfechaVcto = Value
        End Set
    End Property
    Shadows Property Numero() As String Implements brimeMex.brimeMex.ICreditos.Numero
        Get
            Return pNumero
        End Get
        Set(ByVal Value As String)
            pNumero = Value
        End Set
    End Property
    Shadows Property Origen() As Integer Implements brimeMex.brimeMex.ICreditos.Origen
        Get
            Return pOrigen
        End Get
        Set(ByVal Value As Integer)
            pOrigen = Value
        End Set
    End Property
    Shadows Property Pasig() As Double Implements brimeMex.brimeMex.ICreditos.Pasig
        Get
            Return pPasig
        End Get
        Set(ByVal Value As Double)
            pPasig = Value
        End Set
    End Property
    Shadows Property Saldo() As Double Implements brimeMex.brimeMex.ICreditos.Saldo
        Get
            Return pSaldo
        End Get
        Set(ByVal Value As Double)
            pSaldo = Value
        End Set
    End Property
    Shadows Property TipoDocto() As String Implements brimeMex.brimeMex.ICreditos.TipoDocto
        Get
            Return pTipoDocto
        End Get
        Set(ByVal Value As String)
            pTipoDocto = Value
        End Set
    End Property

    Dim pOrigen As Integer
    Dim pCuenta As String
    Dim pTipoDocto As String
    Dim pNumero As String
    Dim pfechaVcto As Date
    Dim pFecha As Date
    Dim pSaldo As Double
    Dim pPasig As Double
    Dim pCodlegal As String
    Dim pEmpresa As String
End Class

''' <summary>
''' Per company, account and document type, holds a document count and three balances. The class
''' itself computes none of them.
''' </summary>
Public Class ElvavelCredResumen
    Public Empresa As String
    Public Cuenta As String
    Public Tipodocto As String
    Public Doctos As Integer
    Public SVencido As Double
    Public SVencer As Double
    Public STotal As Double
End Class

''' <summary>
''' One detail line with an account, document number, due date and balance; it only carries values.
''' </summary>
Public Class ElvavelDetalle
    Public Empresa As String
    Public IdCtaCte As String
    Public Cuenta As String
    Public Tipodocto As String
    Public Nro As String
    Public FechaVcto As Date
    Public Saldo As Double
End Class
