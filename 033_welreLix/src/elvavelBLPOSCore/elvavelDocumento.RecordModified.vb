' Tracks whether a loaded document has changed since its last snapshot, and handles reading,
' clearing and one compound-interest formula value. PostRead copies the header fields into the
' Save_ fields. SysRecordModified compares the current fields, the child collections and the
' pending-deletion lists against that snapshot. DBRead enables the record only when Program_Read
' succeeds, and DBClear disables it again. While the record is disabled, SysRecordModified reports
' no change. Option Compare Text makes the string comparisons ignore case, so a change only in
' letter case in Glosa or Comentario is not seen as a modification.
Option Compare Text
Option Strict Off
Option Explicit On

Imports brimeMex
Imports brimeMex.brimeMex
Imports elvavelBLComercialCore
Imports System.Windows.Forms
Imports elvavelGeneral
Imports elvavelBLComercialCore.elvavelBLComercialCore
Imports zennoTec



Namespace elvavelBLPOSCore


Partial Public Class elvavelDocumento
    Implements Idocumento
    Implements brimeMex.brimeMex.IVigencia

    ''' <summary>
    ''' Returns True when the document must be treated as changed: it is new, it fails validation
    ''' when WithValidate is set, it has pending deletions, a child row or formula is flagged, or a
    ''' header field differs from its snapshot. It returns False only when every check passes or the
    ''' record is disabled or locked.
    ''' </summary>
    Public Property SysRecordModified(Optional ByVal WithValidate As Boolean = False, Optional ByVal IsErr As Boolean = False) As Boolean
        Get
            SysRecordModified = False
            IsErr = False
            ' If reading SysRecordEnabled or Lock_Level raises an error, control jumps to NoModif
            ' and the result is False. A lock level of 3 or more also counts as unmodified.
            On Error GoTo NoModif
            If Not SysRecordEnabled Or Lock_Level >= 3 Then Exit Property
            On Error GoTo 0

            ' From here on, any error goes to RecError, which reports the record as modified.
            ' Callers therefore lean toward saving rather than losing changes.
            On Error GoTo RecError
            ' The result is preset to True so that every early Exit Property below reports a
            ' change. Only reaching the final assignment yields False.
            SysRecordModified = True
            ' A new document always counts as modified, so validation and comparisons are skipped.
            If BNuevo Then
                Exit Property
            End If
            If WithValidate Then
                ' A validation failure still returns True and also sets IsErr.
                If Not ValidaDatos(Me) Then
                    IsErr = True
                    Exit Property
                End If
            End If

            ' Any queued deletion in products, payments, formulas or the T and E payment lists
            ' counts as a change, even if nothing else differs.
            If DeletedProductos.Count > 0 Or DeletedPagos.Count > 0 Or DeletedPagosT.Count > 0 Or DeletedPagosE.Count > 0 Or DeletedFormulas.Count > 0 Then
                Exit Property
            End If

            'veficamos el resto
            Dim x As elvavelDocumentoD
            ' The first product row that flags itself as modified ends the check.
            For Each x In Productos
                If x.SysProductosModif Then Exit Property
            Next
            Dim f As elvavelDocumentoP
            For Each f In Pagos
                If f.SysPagosModif Then Exit Property
            Next
            ' PagosT and PagosE reuse f because all three payment lists hold elvavelDocumentoP
            ' rows.
            For Each f In PagosT
                If f.SysPagosModif Then Exit Property
            Next
            For Each f In PagosE
                If f.SysPagosModif Then Exit Property
            Next

            Dim x1 As ElvavelDefinicionFormulas
            For Each x1 In Formulas
                If x1.SysFormulasModif Then Exit Property
            Next

            'campos reales
            If _
Save_TipoDocto <> TipoDocto Or _
Save_Numero <> Numero Or _
Save_Correlativo <> Correlativo Or _
Save_Fecha <> Fecha Or _
Save_IdCtaCte <> IdCtacte Or _
Save_Bodega <> Bodega Or _
Save_CodLocal <> CodLocal Or _
Save_Vendedor <> Vendedor Or _
Save_CentroCosto <> CentroCosto Or _
Save_FechaVcto <> FechaVcto Or _
Save_ListaPrecio <> ListaPrecio Or _
Save_Analisis <> Analisis Or _
Save_Zona <> Zona Or _
Save_TipoCta <> TipoCta Or _
Save_Moneda <> Moneda Or _
Save_Paridad <> Paridad Or _
Save_RefTipoDocto <> RefTipoDocto Or _
Save_RefCorrelativo <> RefCorrelativo Or _
Save_Neto <> Neto Or _
Save_SubTotal <> Subtotal Or _
Save_Total <> total Or _
Save_NetoIngreso <> NetoIngreso Or _
Save_SubTotalIngreso <> SubtotalIngreso Or _
Save_TotalIngreso <> totalIngreso Or _
Save_Centraliza <> centraliza Or _
Save_Costeo <> Costeo Or _
Save_Aprobacion <> Aprobacion Or _
Save_PeriodoLibro <> PeriodoLibro Or _
Save_FactorMonto <> FactorMonto Or _
Save_FactorMontoProyectado <> FactorMontoProyectado Or _
Save_TipoCtaCte <> TipoCtaCte Or _
Save_Glosa <> Glosa Or _
Save_Comentario <> Comentario Or _
Save_Estado <> Estado Or _
Save_FechaEstado <> FechaEstado Or _
Save_Vigencia <> Vigencia Or _
Save_Emitido <> Emitido Or _
Save_Adjuntos <> Adjuntos Or _
Save_Direccion <> Direccion Or _
Save_Ciudad <> Ciudad Or _
Save_Comuna <> comuna Or _
Save_EstadoDir <> EstadoDir Or _
Save_Pais <> pais Or _
Save_Contacto <> Contacto Or _
Save_NetoBimoneda <> NetoBimoneda Or _
Save_SubTotalBimoneda <> SubTotalBimoneda Or _
Save_TotalBimoneda <> TotalBimoneda Or _
Save_ParidadBimoneda <> ParidadBimoneda Or _
Save_Analisis1 <> Analisis1 Or _
Save_Analisis2 <> Analisis2 Or _
Save_Analisis3 <> Analisis3 Or _
Save_Analisis4 <> Analisis4 Or _
Save_Analisis5 <> Analisis5 Or _
Save_Analisis6 <> Analisis6 Or _
Save_Analisis7 <> Analisis7 Or _
Save_Analisis8 <> Analisis8 Or _
Save_Analisis9 <> Analisis9 Or _
Save_Analisis10 <> Analisis10 Or _
Save_Analisis11 <> Analisis11 Or _
Save_Analisis12 <> Analisis12 Or _
Save_Analisis13 <> Analisis13 Or _
Save_Analisis14 <> Analisis14 Or _
Save_Analisis15 <> Analisis15 Or _
Save_Analisis16 <> Analisis16 Or _
Save_Analisis17 <> Analisis17 Or _
Save_Analisis18 <> Analisis18 Or _
Save_Analisis19 <> Analisis19 Or _
Save_Analisis20 <> Analisis20 Or _
Save_Analisis21 <> Analisis21 Or _
Save_Analisis22 <> Analisis22 Or _
Save_Analisis23 <> Analisis23 Or _
Save_Analisis24 <> Analisis24 Or _
Save_Analisis25 <> Analisis25 Or _
Save_Analisis26 <> Analisis26 Or _
Save_Analisis27 <> Analisis27 Or _
Save_Analisis28 <> Analisis28 Or _
Save_Analisis29 <> Analisis29 Or _
Save_Analisis30 <> Analisis30 Or _
Save_Analisis31 <> Analisis31 Or _
Save_Analisis32 <> Analisis32 Or _
Save_Analisis33 <> Analisis33 Or _
Save_Analisis34 <> Analisis34 Or _
Save_Analisis35 <> Analisis35 Or _
Save_Analisis36 <> Analisis36 Or _
Save_Analisis37 <> Analisis37 Or _
Save_Analisis38 <> Analisis38 Or _
Save_Analisis39 <> Analisis39 Or _
Save_Analisis40 <> Analisis40 Or _
Save_Analisis41 <> Analisis41 Or _
Save_Analisis42 <> Analisis42 Or _
Save_Analisis43 <> Analisis43 Or _
Save_Analisis44 <> Analisis44 Or _
Save_Analisis45 <> Analisis45 Or _
Save_Analisis46 <> Analisis46 Or _
Save_Analisis47 <> Analisis47 Or _
Save_Analisis48 <> Analisis48 Or _
Save_Analisis49 <> Analisis49 Or _
Save_Analisis50 <> Analisis50 Or _
Save_Analisis51 <> Analisis51 Or _
Save_Analisis52 <> Analisis52 Or _
Save_Analisis53 <> Analisis53 Or _
Save_Analisis54 <> Analisis54 Or _
Save_Analisis55 <> Analisis55 Or _
Save_Analisis56 <> Analisis56 Or _
Save_Analisis57 <> Analisis57 Or _
Save_Analisis58 <> Analisis58 Or _
Save_Analisis59 <> Analisis59 Or _
Save_Analisis60 <> Analisis60 _
 Then
                ' At least one header field differs from the value saved by PostRead. Caja,
                ' IdMovCaja and Valoriza are snapshotted but not part of this comparison, so
                ' changing only those leaves the document unmodified.
                Exit Property

            End If

            ' Every collection and field matched its snapshot.
            SysRecordModified = False

            Exit Property
NoModif:
            SysRecordModified = False
            Exit Property
RecError:
            ' Shows the error text and returns True with IsErr set.
            MsgBox("Error al verificar registro" & Err.Description, MsgBoxStyle.Critical, NombreAPP)
            SysRecordModified = True
            IsErr = True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Delegates to elvavelPOSDA_Documentos, bound to this document, and returns whatever
    ''' LoadVerCaja reports.
    ''' </summary>
    Public Function VerCaja() As Boolean
        Dim x As New elvavelPOSDA_Documentos
        x.Documento = Me
        If x.LoadVerCaja Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Computes the total interest of an annuity loan and stores it in the named formula. The
    ''' payment is r = V·i/(1−(1+i)^−n) and the interest is r·n − V. Example: V=1000, rate 10, n=2
    ''' gives r=100/0.173554≈576.19 and Ri≈152.38. With NroCuota 0 or a zero rate, the Double
    ''' division yields Infinity or NaN instead of raising an error.
    ''' </summary>
    Public Sub CalcularInteresCompuesto(NroCuota As Integer, ByVal Formula1 As String)
        'tir (1+i)^-n *n
        'Vf = Vp * r
        'r = Vp / 1 - ( 1 + tasa)^-n)

        Dim V, i, r, Vf, Ri As Double

        V = Me.totalIngreso
        ' The rate is stored as a percentage, which is why it is divided by 100 in the formula.
        i = ParamG.TasaInteresC
        r = V * (i / 100) / (1 - (1 + i / 100) ^ (-1 * NroCuota))
        Ri = r * NroCuota - V

        ' The formula entry is bound to this document before its value is set.
        Formulas(Formula1).documento = Me
        Formulas(Formula1).TextValue = Ri
    End Sub

    ''' <summary>
    ''' Returns True only when a document type is selected, the user may read, and Program_Read
    ''' succeeds. Every other path leaves the default False.
    ''' </summary>
    Public Function DBRead(ByVal Nuevo As Boolean, Optional ByVal Pos As Long = 0) As Boolean

        ' With no current document type, it returns False without clearing anything.
        If Len(CurTipoDocto.TipoDocto) <= 0 Then Exit Function

        ' Without read permission, it warns the user and clears the record while keeping the key.
        If Not Me.SysAllowRead(True) Then
            MsgBox("Usuario no tiene permiso de lectura para documentos " & TipoDocto, MsgBoxStyle.Exclamation, NombreAPP)
            DBClear(True)
            Exit Function
        End If

        ' BNuevo is set to True before reading, so the final value is whatever Program_Read
        ' leaves.
        BNuevo = True
        On Error GoTo ReadErr
        ' A failed read clears the record, and the function returns False.
        If Not Program_Read(Nuevo) Then DBClear(True) : Exit Function
        On Error GoTo 0
        ' Enabling the record only after a successful read lets SysRecordModified start its real
        ' checks.
        SysRecordEnabled = True
        DBRead = True
        Exit Function
ReadErr:
        MsgBox("Error al leer registro" & vbCrLf & Err.Description & " - " & Err.Description, MsgBoxStyle.Critical)
        DBClear(True)
        Exit Function
    End Function

    ''' <summary>
    ''' Resets the document to an empty, disabled, new state. The result comes from Clear, or is
    ''' False if the reset itself raises an error.
    ''' </summary>
    Public Function DBClear(Optional ByVal RetainKey As Boolean = False) As Boolean
        On Error GoTo ClearErr
        ' Disabling the record first makes SysRecordModified report no change while the document
        ' is cleared.
        SysRecordEnabled = False
        BNuevo = True
        On Error GoTo 0

        ' Only Productos, Pagos, their deletion lists and DeletedFormulas are released here.
        ' PagosT, PagosE, Formulas and their deletion lists keep their current objects.
        Productos = Nothing
        DeletedProductos = Nothing
        Pagos = Nothing
        DeletedPagos = Nothing

        DeletedFormulas = Nothing

        DBClear = Clear
        Exit Function

ClearErr:
        MsgBox("Error al iniciar nuevo registro" & vbCrLf & Err.Description & " - " & Err.Description, MsgBoxStyle.Critical)
        DBClear = False
        Exit Function
    End Function


    ''' <summary>
    ''' Snapshots the current header values as the baseline that SysRecordModified compares against.
    ''' Call it after the fields hold the loaded or saved state; otherwise every difference from
    ''' stale values reads as a modification.
    ''' </summary>
    Public Sub PostRead()

        Save_TipoDocto = TipoDocto
        Save_Numero = Numero
        Save_Correlativo = Correlativo
        Save_Fecha = Fecha
        Save_IdCtaCte = IdCtacte
        Save_Bodega = Bodega
        Save_CodLocal = CodLocal
        Save_Vendedor = Vendedor
        Save_CentroCosto = CentroCosto
        Save_FechaVcto = FechaVcto
        Save_ListaPrecio = ListaPrecio
        Save_Analisis = Analisis
        Save_Zona = Zona
        ' Caja, IdMovCaja and Valoriza are captured here even though the modification check
        ' ignores them.
        Save_Caja = caja
        Save_TipoCta = TipoCta
        Save_Moneda = Moneda
        Save_Paridad = Paridad
        Save_IdMovCaja = IdMovCaja
        Save_RefTipoDocto = RefTipoDocto
        Save_RefCorrelativo = RefCorrelativo
        Save_Neto = Neto
        Save_SubTotal = Subtotal
        Save_Total = total
        Save_NetoIngreso = NetoIngreso
        Save_SubTotalIngreso = SubtotalIngreso
        Save_TotalIngreso = totalIngreso
        Save_Centraliza = centraliza
        Save_Valoriza = Valoriza
        Save_Costeo = Costeo
        Save_Aprobacion = Aprobacion
        Save_PeriodoLibro = PeriodoLibro
        Save_FactorMonto = FactorMonto
        Save_FactorMontoProyectado = FactorMontoProyectado
        Save_TipoCtaCte = TipoCtaCte
        Save_Glosa = Glosa
        Save_Comentario = Comentario
        Save_Estado = Estado
        Save_FechaEstado = FechaEstado
        Save_Vigencia = Vigencia

        Save_Emitido = Emitido
        Save_Adjuntos = Adjuntos
        Save_Direccion = Direccion
        Save_Ciudad = Ciudad
        Save_Comuna = comuna
        Save_EstadoDir = EstadoDir
        Save_Pais = pais
        Save_Contacto = Contacto

        Save_Analisis1 = Analisis1
        Save_Analisis2 = Analisis2
        Save_Analisis3 = Analisis3
        Save_Analisis4 = Analisis4
        Save_Analisis5 = Analisis5
        Save_Analisis6 = Analisis6
        Save_Analisis7 = Analisis7
        Save_Analisis8 = Analisis8
        Save_Analisis9 = Analisis9
        Save_Analisis10 = Analisis10
        Save_Analisis11 = Analisis11
        Save_Analisis12 = Analisis12
        Save_Analisis13 = Analisis13
        Save_Analisis14 = Analisis14
        Save_Analisis15 = Analisis15
        Save_Analisis16 = Analisis16
        Save_Analisis17 = Analisis17
        Save_Analisis18 = Analisis18
        Save_Analisis19 = Analisis19
        Save_Analisis20 = Analisis20
        Save_Analisis21 = Analisis21
        Save_Analisis22 = Analisis22
        Save_Analisis23 = Analisis23
        Save_Analisis24 = Analisis24
        Save_Analisis25 = Analisis25
        Save_Analisis26 = Analisis26
        Save_Analisis27 = Analisis27
        Save_Analisis28 = Analisis28
        Save_Analisis29 = Analisis29
        Save_Analisis30 = Analisis30
        Save_Analisis31 = Analisis31
        Save_Analisis32 = Analisis32
        Save_Analisis33 = Analisis33
        Save_Analisis34 = Analisis34
        Save_Analisis35 = Analisis35
        Save_Analisis36 = Analisis36
        Save_Analisis37 = Analisis37
        Save_Analisis38 = Analisis38
        Save_Analisis39 = Analisis39
        Save_Analisis40 = Analisis40
        Save_Analisis41 = Analisis41
        Save_Analisis42 = Analisis42
        Save_Analisis43 = Analisis43
        Save_Analisis44 = Analisis44
        Save_Analisis45 = Analisis45
        Save_Analisis46 = Analisis46
        Save_Analisis47 = Analisis47
        Save_Analisis48 = Analisis48
        Save_Analisis49 = Analisis49
        Save_Analisis50 = Analisis50
        Save_Analisis51 = Analisis51
        Save_Analisis52 = Analisis52
        Save_Analisis53 = Analisis53
        Save_Analisis54 = Analisis54
        Save_Analisis55 = Analisis55
        Save_Analisis56 = Analisis56
        Save_Analisis57 = Analisis57
        Save_Analisis58 = Analisis58
        Save_Analisis59 = Analisis59
        Save_Analisis60 = Analisis60

        ' The bimoneda amounts are snapshotted with the rest and compared in SysRecordModified.
        Save_ParidadBimoneda = ParidadBimoneda
        Save_NetoBimoneda = NetoBimoneda
        Save_SubTotalBimoneda = SubTotalBimoneda
        Save_TotalBimoneda = TotalBimoneda


        Save_SubTotalIngreso = SubtotalIngreso
        Save_TotalIngreso = totalIngreso

    End Sub



End Class
End Namespace
