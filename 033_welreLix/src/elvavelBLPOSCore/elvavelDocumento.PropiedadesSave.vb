' Exposes a document's header values, totals, payment tables and pending save values through the
' Idocumento interface, with each property reading and writing a private p-prefixed field of the
' same class. Nearly every accessor is a plain pass-through with no validation, so whatever a
' caller assigns, including Nothing, is exactly what later readers get back. SubtotalIngreso and
' totalIngreso are the exceptions: unless swNoValidaEnc is True, they ignore their stored field
' and recompute from the calc object, rounded through ParamG.FormatDecMoneda. The Save_ family
' keeps fields of its own, separate from the working properties with similar names, so values move
' between the two groups only when code copies them. Option Compare Text makes any string
' comparison written in this file case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports brimeMex.brimeMex


Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento
    Implements brimeMex.brimeMex.IVigencia


#Region "Properties"


    ''' <summary>
    ''' Typical of the pass-through pattern used throughout this file: the getter returns the field
    ''' as it is and the setter overwrites it with no trimming or range check, so an unset String
    ''' property returns whatever its field was initialised to.
    ''' </summary>
    Public Property RefTipoDocto() As String Implements brimeMex.brimeMex.IDocumento.RefTipoDocto
        Get
            Return pRefTipoDocto
        End Get
        Set(value As String)
            pRefTipoDocto = value
        End Set
    End Property

    ''' <summary>
    ''' Subtotal is stored, not computed, so it only changes when something assigns it. Unlike
    ''' SubtotalIngreso below, reading it never consults calc or swNoValidaEnc.
    ''' </summary>
    Public Property Subtotal() As Double Implements brimeMex.brimeMex.Idocumento.Subtotal
        Get
            Return pSubtotal
        End Get
        Set(value As Double)
            pSubtotal = value
        End Set
    End Property
    ''' <summary>
    ''' This has its own field, separate from pSubtotal, so assigning Subtotal leaves
    ''' SubTotalBimoneda unchanged. The caller has to keep the two consistent.
    ''' </summary>
    Public Property SubTotalBimoneda() As Double Implements brimeMex.brimeMex.Idocumento.SubTotalBimoneda
        Get
            Return pSubTotalBimoneda
        End Get
        Set(value As Double)
            pSubTotalBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' SubtotalIngreso is the only subtotal here whose getter can return something other than its
    ''' field. Its source depends on swNoValidaEnc, so two reads can differ if the flag or calc
    ''' changes between them, even though nothing was assigned to this property.
    ''' </summary>
    Public Property SubtotalIngreso() As Double Implements brimeMex.brimeMex.Idocumento.SubtotalIngreso
        Get
            ' When the flag is True, the getter returns the value last given to the setter.
            ' Otherwise it returns the live figure from calc, which must then be set, because
            ' reading calc.Subtotal on Nothing raises a NullReferenceException.
            If swNoValidaEnc = True Then
                Return pSubtotalIngreso
            Else
                ' Format yields a String, and returning it from a Double property relies on Option
                ' Strict being Off, so the text is converted back to a number using the current
                ' culture. The net effect is rounding: if FormatDecMoneda held "0.00" and
                ' calc.Subtotal were 10.456, Format gives "10.46" and the getter returns 10.46.
                ' The pattern must therefore produce text the current culture can read back as a
                ' number.
                Return Format(calc.Subtotal, ParamG.FormatDecMoneda)
            End If
        End Get
        Set(value As Double)
            ' The assigned value is kept in pSubtotalIngreso but is visible through the getter
            ' only while swNoValidaEnc is True. With the flag False, assigning here has no effect
            ' on what readers see.
            pSubtotalIngreso = value
        End Set
    End Property


    Public Property TipoComprobante() As String Implements brimeMex.brimeMex.Idocumento.TipoComprobante
        Get
            Return pTipoComprobante
        End Get
        Set(value As String)
            pTipoComprobante = value
        End Set
    End Property

    Public Property TipoCta() As String Implements brimeMex.brimeMex.Idocumento.TipoCta
        Get
            Return pTipoCta
        End Get
        Set(value As String)
            pTipoCta = value
        End Set
    End Property

    Public Property TipoCtaCte() As String Implements brimeMex.brimeMex.Idocumento.TipoCtaCte
        Get
            Return pTipoCtaCte
        End Get
        Set(value As String)
            pTipoCtaCte = value
        End Set
    End Property

    ''' <summary>
    ''' The stored total has no link to calc, so it can disagree with totalIngreso whenever
    ''' swNoValidaEnc is False and calc has been recalculated since total was last assigned.
    ''' </summary>
    Public Property total() As Double Implements brimeMex.brimeMex.Idocumento.total
        Get
            Return ptotal
        End Get
        Set(value As Double)
            ptotal = value
        End Set
    End Property
    ''' <summary>
    ''' This is stored independently of ptotal, and nothing in this file derives one from the other.
    ''' </summary>
    Public Property TotalBimoneda() As Double Implements brimeMex.brimeMex.Idocumento.TotalBimoneda
        Get
            Return pTotalBimoneda
        End Get
        Set(value As Double)
            pTotalBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' totalIngreso mirrors SubtotalIngreso but reads calc.total instead of calc.Subtotal. The same
    ''' flag rules, the same requirement that calc be set, and the same rounding through
    ''' FormatDecMoneda apply.
    ''' </summary>
    Public Property totalIngreso() As Double Implements brimeMex.brimeMex.Idocumento.totalIngreso
        Get
            If swNoValidaEnc = True Then
                Return ptotalIngreso
            Else
                ' The value goes through the same format-then-convert round trip as the subtotal.
                ' For example, with a pattern of "0.00", a calc.total of 99.995 becomes the text
                ' "100.00" and returns as 100.
                Return Format(calc.total, ParamG.FormatDecMoneda)
            End If
        End Get
        Set(value As Double)
            ' The value stored here is read back only while swNoValidaEnc is True. Otherwise the
            ' getter returns the figure computed from calc.
            ptotalIngreso = value
        End Set
    End Property

    Public Property UsuarioModif() As String Implements brimeMex.brimeMex.Idocumento.UsuarioModif
        Get
            Return pUsuarioModif
        End Get
        Set(value As String)
            pUsuarioModif = value
        End Set
    End Property

    Public Property Valoriza() As String Implements brimeMex.brimeMex.Idocumento.Valoriza
        Get
            Return pValoriza
        End Get
        Set(value As String)
            pValoriza = value
        End Set
    End Property

    ''' <summary>
    ''' This property satisfies Idocumento.Vigencia. It stores the value as a String with no format
    ''' check, so any text a caller assigns is returned unchanged.
    ''' </summary>
    Public Property Vigencia() As String Implements brimeMex.brimeMex.Idocumento.Vigencia
        Get
            Return pVigencia
        End Get
        Set(value As String)
            pVigencia = value
        End Set
    End Property

    Public Property Zona() As String Implements brimeMex.brimeMex.Idocumento.Zona
        Get
            Return pZona
        End Get
        Set(value As String)
            pZona = value
        End Set
    End Property

    Public Property Usuario() As String Implements brimeMex.brimeMex.Idocumento.Usuario
        Get
            Return pUsuario
        End Get
        Set(value As String)
            pUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain Double with no bounds. Zero, negative values and values above 100 are all
    ''' stored as given.
    ''' </summary>
    Public Property DrCondPago() As Double Implements brimeMex.brimeMex.Idocumento.DrCondPago
        Get
            Return pDrCondPago
        End Get
        Set(value As Double)
            pDrCondPago = value
        End Set
    End Property

    Public Property ParidadAdic() As Double Implements brimeMex.brimeMex.Idocumento.ParidadAdic
        Get
            Return pParidadAdic
        End Get
        Set(value As Double)
            pParidadAdic = value
        End Set
    End Property

    ''' <summary>
    ''' PorcDr1 through PorcDr4 are four independent fields. Nothing here checks their range or
    ''' their combined sum, and setting one never adjusts the others.
    ''' </summary>
    Public Property PorcDr1() As Double Implements brimeMex.brimeMex.Idocumento.PorcDr1
        Get
            Return pPorcDr1
        End Get
        Set(value As Double)
            pPorcDr1 = value
        End Set
    End Property

    Public Property PorcDr2() As Double Implements brimeMex.brimeMex.Idocumento.PorcDr2
        Get
            Return pPorcDr2
        End Get
        Set(value As Double)
            pPorcDr2 = value
        End Set
    End Property

    Public Property PorcDr3() As Double Implements brimeMex.brimeMex.Idocumento.PorcDr3
        Get
            Return pPorcDr3
        End Get
        Set(value As Double)
            pPorcDr3 = value
        End Set
    End Property

    Public Property PorcDr4() As Double Implements brimeMex.brimeMex.Idocumento.PorcDr4
        Get
            Return pPorcDr4
        End Get
        Set(value As Double)
            pPorcDr4 = value
        End Set
    End Property

    ''' <summary>
    ''' EsSap implements the interface member EsSAP. Visual Basic identifiers are case-insensitive,
    ''' so the two spellings name the same member, just as Idocumento and IDocumento name the same
    ''' interface.
    ''' </summary>
    Public Property EsSap() As Boolean Implements brimeMex.brimeMex.Idocumento.EsSAP
        Get
            Return pEsSap
        End Get
        Set(value As Boolean)
            pEsSap = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is pDtGrProductos, so this property and any other code in the class that
    ''' uses pDtGrProductos share one DataTable instance.
    ''' </summary>
    Public Property DtGrDocumentos() As DataTable Implements brimeMex.brimeMex.Idocumento.DtGrDocumentos
        Get
            Return pDtGrProductos
        End Get
        Set(value As DataTable)
            pDtGrProductos = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the same Collection object the document holds, so adding to or removing
    ''' from the returned collection changes the document's contents directly. Assigning replaces
    ''' the reference, and Nothing is accepted.
    ''' </summary>
    Public Property DeletedPagos() As Collection Implements brimeMex.brimeMex.Idocumento.DeletedPagos
        Get
            Return pDeletedPagos
        End Get
        Set(value As Collection)
            pDeletedPagos = value
        End Set
    End Property

    ''' <summary>
    ''' A DataTable is returned by reference, so rows a caller adds or deletes through this property
    ''' land in the document's own table without any setter call.
    ''' </summary>
    Public Property DtGrPagos() As DataTable Implements brimeMex.brimeMex.Idocumento.DtGrPagos
        Get
            Return pDtGrPagos
        End Get
        Set(value As DataTable)
            pDtGrPagos = value
        End Set
    End Property
    ''' <summary>
    ''' Pagos, DtGrPagos and DeletedPagos are three separate fields. Nothing in these accessors
    ''' keeps the collection, the table and the deleted list in step, so that is left to the code
    ''' that uses them.
    ''' </summary>
    Public Property Pagos() As Collection Implements brimeMex.brimeMex.Idocumento.Pagos
        Get
            Return pPagos
        End Get
        Set(value As Collection)
            pPagos = value
        End Set
    End Property
    ''' <summary>
    ''' This property opens the T-suffixed group, which parallels the Pagos group with three
    ''' independent fields. The PagosE group below follows the same layout.
    ''' </summary>
    Public Property DeletedPagosT() As Collection Implements brimeMex.brimeMex.Idocumento.DeletedPagosT
        Get
            Return pDeletedPagosT
        End Get
        Set(value As Collection)
            pDeletedPagosT = value
        End Set
    End Property

    Public Property DtGrPagosT() As DataTable Implements brimeMex.brimeMex.Idocumento.DtGrPagosT
        Get
            Return pDtGrPagosT
        End Get
        Set(value As DataTable)
            pDtGrPagosT = value
        End Set
    End Property
    Public Property PagosT() As Collection Implements brimeMex.brimeMex.Idocumento.PagosT
        Get
            Return pPagosT
        End Get
        Set(value As Collection)
            pPagosT = value
        End Set
    End Property

    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is 1-based, so callers that index Series or the Pagos
    ''' collections by position start at 1, not 0.
    ''' </summary>
    Public Property Series() As Collection Implements brimeMex.brimeMex.Idocumento.Series
        Get
            Return pSeries
        End Get
        Set(value As Collection)
            pSeries = value
        End Set
    End Property
    ''' <summary>
    ''' The value is a Long with no check that it matches an existing price list. Zero is stored
    ''' like any other number.
    ''' </summary>
    Public Property ListaPrecioID() As Long Implements brimeMex.brimeMex.Idocumento.ListaPrecioID
        Get
            Return pListaPrecioID
        End Get
        Set(value As Long)
            pListaPrecioID = value
        End Set
    End Property
    ''' <summary>
    ''' This flag is stored independently of ListaPrecioID, so changing the price list identifier
    ''' does not reset it.
    ''' </summary>
    Public Property ListaPrecioNeto() As Boolean Implements brimeMex.brimeMex.Idocumento.ListaPrecioNeto
        Get
            Return pListaPrecioNeto
        End Get
        Set(value As Boolean)
            pListaPrecioNeto = value
        End Set
    End Property
    ''' <summary>
    ''' DeletedPagosE, DtGrPagosE and PagosE repeat the Pagos triple with their own fields. Sharing
    ''' an instance between groups happens only if a caller assigns the same object to both.
    ''' </summary>
    Public Property DeletedPagosE() As Collection Implements brimeMex.brimeMex.Idocumento.DeletedPagosE
        Get
            Return pDeletedPagosE
        End Get
        Set(value As Collection)
            pDeletedPagosE = value
        End Set
    End Property
    Public Property DtGrPagosE() As DataTable Implements brimeMex.brimeMex.Idocumento.DtGrPagosE
        Get
            Return pDtGrPagosE
        End Get
        Set(value As DataTable)
            pDtGrPagosE = value
        End Set
    End Property
    Public Property PagosE() As Collection Implements brimeMex.brimeMex.Idocumento.PagosE
        Get
            Return pPagosE
        End Get
        Set(value As Collection)
            pPagosE = value
        End Set
    End Property

    ''' <summary>
    ''' The Save_ properties start here and run to Save_Zona. Each has a dedicated p-prefixed field,
    ''' so assigning a working property such as Subtotal or TipoCta leaves its Save_ counterpart
    ''' untouched.
    ''' </summary>
    Public Property Save_Adjuntos() As Boolean Implements Idocumento.Save_Adjuntos
        Get
            Return pSave_Adjuntos
        End Get
        Set(value As Boolean)
            pSave_Adjuntos = value
        End Set
    End Property
    ''' <summary>
    ''' The base Save_Analisis sits alongside twenty numbered variants. All of them are plain String
    ''' fields with no cross-checks.
    ''' </summary>
    Public Property Save_Analisis() As String Implements Idocumento.Save_Analisis
        Get
            Return pSave_Analisis
        End Get
        Set(value As String)
            pSave_Analisis = value
        End Set
    End Property
    Public Property Save_Analisis1() As String Implements Idocumento.Save_Analisis1
        Get
            Return pSave_Analisis1
        End Get
        Set(value As String)
            pSave_Analisis1 = value
        End Set
    End Property
    ''' <summary>
    ''' The numbered Save_Analisis properties are declared in string-sort order (1, 10 to 19, 2, 20,
    ''' 3 to 9). This affects only where each one appears in the file, not its behaviour.
    ''' </summary>
    Public Property Save_Analisis10() As String Implements Idocumento.Save_Analisis10
        Get
            Return pSave_Analisis10
        End Get
        Set(value As String)
            pSave_Analisis10 = value
        End Set
    End Property
    Public Property Save_Analisis11() As String Implements Idocumento.Save_Analisis11
        Get
            Return pSave_Analisis11
        End Get
        Set(value As String)
            pSave_Analisis11 = value
        End Set
    End Property
    Public Property Save_Analisis12() As String Implements Idocumento.Save_Analisis12
        Get
            Return pSave_Analisis12
        End Get
        Set(value As String)
            pSave_Analisis12 = value
        End Set
    End Property
    Public Property Save_Analisis13() As String Implements Idocumento.Save_Analisis13
        Get
            Return pSave_Analisis13
        End Get
        Set(value As String)
            pSave_Analisis13 = value
        End Set
    End Property
    Public Property Save_Analisis14() As String Implements Idocumento.Save_Analisis14
        Get
            Return pSave_Analisis14
        End Get
        Set(value As String)
            pSave_Analisis14 = value
        End Set
    End Property
    Public Property Save_Analisis15() As String Implements Idocumento.Save_Analisis15
        Get
            Return pSave_Analisis15
        End Get
        Set(value As String)
            pSave_Analisis15 = value
        End Set
    End Property
    Public Property Save_Analisis16() As String Implements Idocumento.Save_Analisis16
        Get
            Return pSave_Analisis16
        End Get
        Set(value As String)
            pSave_Analisis16 = value
        End Set
    End Property
    Public Property Save_Analisis17() As String Implements Idocumento.Save_Analisis17
        Get
            Return pSave_Analisis17
        End Get
        Set(value As String)
            pSave_Analisis17 = value
        End Set
    End Property
    Public Property Save_Analisis18() As String Implements Idocumento.Save_Analisis18
        Get
            Return pSave_Analisis18
        End Get
        Set(value As String)
            pSave_Analisis18 = value
        End Set
    End Property
    Public Property Save_Analisis19() As String Implements Idocumento.Save_Analisis19
        Get
            Return pSave_Analisis19
        End Get
        Set(value As String)
            pSave_Analisis19 = value
        End Set
    End Property
    Public Property Save_Analisis2() As String Implements Idocumento.Save_Analisis2
        Get
            Return pSave_Analisis2
        End Get
        Set(value As String)
            pSave_Analisis2 = value
        End Set
    End Property
    Public Property Save_Analisis20() As String Implements Idocumento.Save_Analisis20
        Get
            Return pSave_Analisis20
        End Get
        Set(value As String)
            pSave_Analisis20 = value
        End Set
    End Property
    Public Property Save_Analisis3() As String Implements Idocumento.Save_Analisis3
        Get
            Return pSave_Analisis3
        End Get
        Set(value As String)
            pSave_Analisis3 = value
        End Set
    End Property
    Public Property Save_Analisis4() As String Implements Idocumento.Save_Analisis4
        Get
            Return pSave_Analisis4
        End Get
        Set(value As String)
            pSave_Analisis4 = value
        End Set
    End Property
    Public Property Save_Analisis5() As String Implements Idocumento.Save_Analisis5
        Get
            Return pSave_Analisis5
        End Get
        Set(value As String)
            pSave_Analisis5 = value
        End Set
    End Property
    Public Property Save_Analisis6() As String Implements Idocumento.Save_Analisis6
        Get
            Return pSave_Analisis6
        End Get
        Set(value As String)
            pSave_Analisis6 = value
        End Set
    End Property
    Public Property Save_Analisis7() As String Implements Idocumento.Save_Analisis7
        Get
            Return pSave_Analisis7
        End Get
        Set(value As String)
            pSave_Analisis7 = value
        End Set
    End Property
    Public Property Save_Analisis8() As String Implements Idocumento.Save_Analisis8
        Get
            Return pSave_Analisis8
        End Get
        Set(value As String)
            pSave_Analisis8 = value
        End Set
    End Property
    Public Property Save_Analisis9() As String Implements Idocumento.Save_Analisis9
        Get
            Return pSave_Analisis9
        End Get
        Set(value As String)
            pSave_Analisis9 = value
        End Set
    End Property
    Public Property Save_Aprobacion() As String Implements Idocumento.Save_Aprobacion
        Get
            Return pSave_Aprobacion
        End Get
        Set(value As String)
            pSave_Aprobacion = value
        End Set
    End Property
    Public Property Save_Bodega() As String Implements Idocumento.Save_Bodega
        Get
            Return pSave_Bodega
        End Get
        Set(value As String)
            pSave_Bodega = value
        End Set
    End Property
    Public Property Save_Caja() As String Implements Idocumento.Save_Caja
        Get
            Return pSave_Caja
        End Get
        Set(value As String)
            pSave_Caja = value
        End Set
    End Property
    Public Property Save_Centraliza() As String Implements Idocumento.Save_Centraliza
        Get
            Return pSave_Centraliza
        End Get
        Set(value As String)
            pSave_Centraliza = value
        End Set
    End Property
    Public Property Save_CentroCosto() As String Implements Idocumento.Save_CentroCosto
        Get
            Return pSave_CentroCosto
        End Get
        Set(value As String)
            pSave_CentroCosto = value
        End Set
    End Property
    Public Property Save_Ciudad() As String Implements Idocumento.Save_Ciudad
        Get
            Return pSave_Ciudad
        End Get
        Set(value As String)
            pSave_Ciudad = value
        End Set
    End Property
    Public Property Save_CodLocal() As String Implements Idocumento.Save_CodLocal
        Get
            Return pSave_CodLocal
        End Get
        Set(value As String)
            pSave_CodLocal = value
        End Set
    End Property
    Public Property Save_Comentario() As String Implements Idocumento.Save_Comentario
        Get
            Return pSave_Comentario
        End Get
        Set(value As String)
            pSave_Comentario = value
        End Set
    End Property
    Public Property Save_Comuna() As String Implements Idocumento.Save_Comuna
        Get
            Return pSave_Comuna
        End Get
        Set(value As String)
            pSave_Comuna = value
        End Set
    End Property
    Public Property Save_Contacto() As String Implements Idocumento.Save_Contacto
        Get
            Return pSave_Contacto
        End Get
        Set(value As String)
            pSave_Contacto = value
        End Set
    End Property
    ''' <summary>
    ''' A Double holds whole numbers exactly up to 2^53, so a correlative such as 123456789
    ''' round-trips without loss. Much larger values could lose their last digits.
    ''' </summary>
    Public Property Save_Correlativo() As Double Implements Idocumento.Save_Correlativo
        Get
            Return pSave_Correlativo
        End Get
        Set(value As Double)
            pSave_Correlativo = value
        End Set
    End Property
    Public Property Save_Costeo() As String Implements Idocumento.Save_Costeo
        Get
            Return pSave_Costeo
        End Get
        Set(value As String)
            pSave_Costeo = value
        End Set
    End Property
    Public Property Save_Direccion() As String Implements Idocumento.Save_Direccion
        Get
            Return pSave_Direccion
        End Get
        Set(value As String)
            pSave_Direccion = value
        End Set
    End Property
    Public Property Save_Emitido() As Boolean Implements Idocumento.Save_Emitido
        Get
            Return pSave_Emitido
        End Get
        Set(value As Boolean)
            pSave_Emitido = value
        End Set
    End Property
    Public Property Save_Estado() As String Implements Idocumento.Save_Estado
        Get
            Return pSave_Estado
        End Get
        Set(value As String)
            pSave_Estado = value
        End Set
    End Property
    Public Property Save_EstadoDir() As String Implements Idocumento.Save_EstadoDir
        Get
            Return pSave_EstadoDir
        End Get
        Set(value As String)
            pSave_EstadoDir = value
        End Set
    End Property
    ''' <summary>
    ''' Save_FactorMonto and Save_FactorMontoProyectado are Long fields with no range check. Zero
    ''' and negative values are stored as given.
    ''' </summary>
    Public Property Save_FactorMonto() As Long Implements Idocumento.Save_FactorMonto
        Get
            Return pSave_FactorMonto
        End Get
        Set(value As Long)
            pSave_FactorMonto = value
        End Set
    End Property
    Public Property Save_FactorMontoProyectado() As Long Implements Idocumento.Save_FactorMontoProyectado
        Get
            Return pSave_FactorMontoProyectado
        End Get
        Set(value As Long)
            pSave_FactorMontoProyectado = value
        End Set
    End Property
    ''' <summary>
    ''' The three Save_ dates are stored as assigned, with no checks between them. For instance,
    ''' Save_FechaVcto may be set earlier than Save_Fecha.
    ''' </summary>
    Public Property Save_Fecha() As Date Implements Idocumento.Save_Fecha
        Get
            Return pSave_Fecha
        End Get
        Set(value As Date)
            pSave_Fecha = value
        End Set
    End Property
    Public Property Save_FechaEstado() As Date Implements Idocumento.Save_FechaEstado
        Get
            Return pSave_FechaEstado
        End Get
        Set(value As Date)
            pSave_FechaEstado = value
        End Set
    End Property
    Public Property Save_FechaVcto() As Date Implements Idocumento.Save_FechaVcto
        Get
            Return pSave_FechaVcto
        End Get
        Set(value As Date)
            pSave_FechaVcto = value
        End Set
    End Property
    Public Property Save_Glosa() As String Implements Idocumento.Save_Glosa
        Get
            Return pSave_Glosa
        End Get
        Set(value As String)
            pSave_Glosa = value
        End Set
    End Property
    Public Property Save_IdCtaCte() As String Implements Idocumento.Save_IdCtaCte
        Get
            Return pSave_IdCtaCte
        End Get
        Set(value As String)
            pSave_IdCtaCte = value
        End Set
    End Property
    Public Property Save_IdFolioSucursal() As String Implements Idocumento.Save_IdFolioSucursal
        Get
            Return pSave_IdFolioSucursal
        End Get
        Set(value As String)
            pSave_IdFolioSucursal = value
        End Set
    End Property
    Public Property Save_IdMovCaja() As String Implements Idocumento.Save_IdMovCaja
        Get
            Return pSave_IdMovCaja
        End Get
        Set(value As String)
            pSave_IdMovCaja = value
        End Set
    End Property
    Public Property Save_ListaPrecio() As String Implements Idocumento.Save_ListaPrecio
        Get
            Return pSave_ListaPrecio
        End Get
        Set(value As String)
            pSave_ListaPrecio = value
        End Set
    End Property
    Public Property Save_Moneda() As String Implements Idocumento.Save_Moneda
        Get
            Return pSave_Moneda
        End Get
        Set(value As String)
            pSave_Moneda = value
        End Set
    End Property
    ''' <summary>
    ''' Save_Neto, Save_NetoBimoneda and Save_NetoIngreso are independent. Unlike SubtotalIngreso
    ''' and totalIngreso, Save_NetoIngreso never consults calc or swNoValidaEnc.
    ''' </summary>
    Public Property Save_Neto() As Double Implements Idocumento.Save_Neto
        Get
            Return pSave_Neto
        End Get
        Set(value As Double)
            pSave_Neto = value
        End Set
    End Property
    Public Property Save_NetoBimoneda() As Double Implements Idocumento.Save_NetoBimoneda
        Get
            Return pSave_NetoBimoneda
        End Get
        Set(value As Double)
            pSave_NetoBimoneda = value
        End Set
    End Property
    Public Property Save_NetoIngreso() As Double Implements Idocumento.Save_NetoIngreso
        Get
            Return pSave_NetoIngreso
        End Get
        Set(value As Double)
            pSave_NetoIngreso = value
        End Set
    End Property
    ''' <summary>
    ''' This is declared as Double even though the name suggests a count. Whole values stay exact
    ''' within the 2^53 limit noted for Save_Correlativo.
    ''' </summary>
    Public Property Save_NroMensaje() As Double Implements Idocumento.Save_NroMensaje
        Get
            Return pSave_NroMensaje
        End Get
        Set(value As Double)
            pSave_NroMensaje = value
        End Set
    End Property
    ''' <summary>
    ''' The number is kept as a String, so leading zeros or non-digit characters survive unchanged,
    ''' and no numeric parsing happens here.
    ''' </summary>
    Public Property Save_Numero() As String Implements Idocumento.Save_Numero
        Get
            Return pSave_Numero
        End Get
        Set(value As String)
            pSave_Numero = value
        End Set
    End Property
    Public Property Save_Pais() As String Implements Idocumento.Save_Pais
        Get
            Return pSave_Pais
        End Get
        Set(value As String)
            pSave_Pais = value
        End Set
    End Property
    Public Property Save_Paridad() As Double Implements Idocumento.Save_Paridad
        Get
            Return pSave_Paridad
        End Get
        Set(value As Double)
            pSave_Paridad = value
        End Set
    End Property
    Public Property Save_ParidadBimoneda() As Double Implements Idocumento.Save_ParidadBimoneda
        Get
            Return pSave_ParidadBimoneda
        End Get
        Set(value As Double)
            pSave_ParidadBimoneda = value
        End Set
    End Property
    Public Property Save_PeriodoLibro() As Long Implements Idocumento.Save_PeriodoLibro
        Get
            Return pSave_PeriodoLibro
        End Get
        Set(value As Long)
            pSave_PeriodoLibro = value
        End Set
    End Property
    ''' <summary>
    ''' Save_RefCorrelativo is stored as a Double, while Save_RefTipoDocto below is a String. They
    ''' are separate fields, and nothing here requires both to be set together.
    ''' </summary>
    Public Property Save_RefCorrelativo() As Double Implements Idocumento.Save_RefCorrelativo
        Get
            Return pSave_RefCorrelativo
        End Get
        Set(value As Double)
            pSave_RefCorrelativo = value
        End Set
    End Property
    Public Property Save_ReferenciaExterna() As String Implements Idocumento.Save_ReferenciaExterna
        Get
            Return pSave_ReferenciaExterna
        End Get
        Set(value As String)
            pSave_ReferenciaExterna = value
        End Set
    End Property
    Public Property Save_RefTipoDocto() As String Implements Idocumento.Save_RefTipoDocto
        Get
            Return pSave_RefTipoDocto
        End Get
        Set(value As String)
            pSave_RefTipoDocto = value
        End Set
    End Property
    ''' <summary>
    ''' This differs from Subtotal and SubtotalIngreso above: it is a plain stored value, so it
    ''' reflects calc only if some caller copies the computed figure into it.
    ''' </summary>
    Public Property Save_SubTotal() As Double Implements Idocumento.Save_SubTotal
        Get
            Return pSave_SubTotal
        End Get
        Set(value As Double)
            pSave_SubTotal = value
        End Set
    End Property
    Public Property Save_SubTotalBimoneda() As Double Implements Idocumento.Save_SubTotalBimoneda
        Get
            Return pSave_SubTotalBimoneda
        End Get
        Set(value As Double)
            pSave_SubTotalBimoneda = value
        End Set
    End Property
    Public Property Save_SubTotalIngreso() As Double Implements Idocumento.Save_SubTotalIngreso
        Get
            Return pSave_SubTotalIngreso
        End Get
        Set(value As Double)
            pSave_SubTotalIngreso = value
        End Set
    End Property
    Public Property Save_TipoCta() As String Implements Idocumento.Save_TipoCta
        Get
            Return pSave_TipoCta
        End Get
        Set(value As String)
            pSave_TipoCta = value
        End Set
    End Property
    Public Property Save_TipoCtaCte() As String Implements Idocumento.Save_TipoCtaCte
        Get
            Return pSave_TipoCtaCte
        End Get
        Set(value As String)
            pSave_TipoCtaCte = value
        End Set
    End Property
    Public Property Save_TipoDocto() As String Implements Idocumento.Save_TipoDocto
        Get
            Return pSave_TipoDocto
        End Get
        Set(value As String)
            pSave_TipoDocto = value
        End Set
    End Property
    ''' <summary>
    ''' Save_Total, Save_TotalBimoneda and Save_TotalIngreso have their own fields, so changes to
    ''' total, totalIngreso or calc do not flow into them automatically.
    ''' </summary>
    Public Property Save_Total() As Double Implements Idocumento.Save_Total
        Get
            Return pSave_Total
        End Get
        Set(value As Double)
            pSave_Total = value
        End Set
    End Property
    Public Property Save_TotalBimoneda() As Double Implements Idocumento.Save_TotalBimoneda
        Get
            Return pSave_TotalBimoneda
        End Get
        Set(value As Double)
            pSave_TotalBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' Save_TotalIngreso implements the interface member Save_totalIngreso. The difference in
    ''' capital letters does not matter in Visual Basic.
    ''' </summary>
    Public Property Save_TotalIngreso() As Double Implements Idocumento.Save_totalIngreso
        Get
            Return pSave_TotalIngreso
        End Get
        Set(value As Double)
            pSave_TotalIngreso = value
        End Set
    End Property
    Public Property Save_Valoriza() As String Implements Idocumento.Save_Valoriza
        Get
            Return pSave_Valoriza
        End Get
        Set(value As String)
            pSave_Valoriza = value
        End Set
    End Property
    Public Property Save_Vendedor() As String Implements Idocumento.Save_Vendedor
        Get
            Return pSave_Vendedor
        End Get
        Set(value As String)
            pSave_Vendedor = value
        End Set
    End Property
    Public Property Save_Vigencia() As String Implements Idocumento.Save_Vigencia
        Get
            Return pSave_Vigencia
        End Get
        Set(value As String)
            pSave_Vigencia = value
        End Set
    End Property
    Public Property Save_Zona() As String Implements Idocumento.Save_Zona
        Get
            Return pSave_Zona
        End Get
        Set(value As String)
            pSave_Zona = value
        End Set
    End Property
    ''' <summary>
    ''' Aprueba_P, UsuarioAprueb and FechaAprueb are three independent fields. Setting the flag does
    ''' not fill in the user or the date, and clearing it does not reset them.
    ''' </summary>
    Public Property Aprueba_P() As Boolean Implements Idocumento.Aprueba_P
        Get
            Return pAprueba_P
        End Get
        Set(value As Boolean)
            pAprueba_P = value
        End Set
    End Property
    ''' <summary>
    ''' The approver is stored as free text, and no check ties it to Usuario or UsuarioModif.
    ''' </summary>
    Public Property UsuarioAprueb() As String Implements Idocumento.UsuarioAprueb
        Get
            Return pUsuarioAprueb
        End Get
        Set(value As String)
            pUsuarioAprueb = value
        End Set
    End Property

    ''' <summary>
    ''' The approval date is stored exactly as assigned, including its time part. Nothing here
    ''' compares it with Save_Fecha or Save_FechaEstado.
    ''' </summary>
    Public Property FechaAprueb() As Date Implements Idocumento.FechaAprueb
        Get
            Return pFechaAprueb
        End Get
        Set(value As Date)
            pFechaAprueb = value
        End Set
    End Property



#End Region


End Class
End Namespace
