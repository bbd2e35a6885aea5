' Shared state and helpers for a sales-entry screen: the main document (DocumentoMG), an optional
' return document (DocumentoDV) and other document sets, each with its type list, calculator and
' product collection, held as module-level variables that forms fill before calling the helpers.
' The combo helpers load document types from a Collection and choose a default one.
' GuardarDocumento saves the return document and then the main one, and deletes the return
' document if the main one fails. Option Compare Text makes every string comparison here ignore
' case, so "S" and "s" match the same way.
Option Compare Text
Imports welreLix
Imports welreLix.elvavelBLPOSCore
Public Module MdGeneral
    Public ParamSeguridadERP As New ElvavelParamSeguridadERP
    Public ParamComercialMG As New elvavelComercial
    Public DocumentoMG As elvavelDocumento
    Public ParamgeneralMG As ElvavelParamGenerales
    Public DBcalcMG As DBCAlc
    Public TipoDocumentosMG As ElvavelTipoDocumento
    Public ProductosMG As elvavelDocumentoD
    Public PagosMG As elvavelDocumentoP
    Public FCtacte As ElvavelCtaCte
    Public MsgMensaje = "Ingreso de movimientos de venta"
    Public idxNumerosSelPrec
    Public vecDoctos
    Public SesionDI As String
    ''' <summary>
    ''' Set by GuardarDocumento: True once the main document is stored and False after any failed
    ''' save.
    ''' </summary>
    Public SwGuardarPago As Boolean
    Public CancelCanje As Boolean
    'Documento Devolucion
    Public DocumentoDC, DocumentoDV As elvavelDocumento
    Public TipoDocumentosDC As ElvavelTipoDocumento
    Public DBcalcDC As DBCAlc
    Public ProductosDC As elvavelDocumentoD
    'Documento Devolucion Venta
    
    Public TipoDocumentosDV As ElvavelTipoDocumento
    Public DBcalcDV As DBCAlc
    Public ProductosDV As elvavelDocumentoD
    'Documento Orden Compra
    Public DocumentoPD As elvavelDocumento
    Public TipoDocumentosPD As ElvavelTipoDocumento
    Public DBcalcPD As DBCAlc
    Public ProductosPD As elvavelDocumentoD
   
    Public PERMISOSAP As ElvavelPermisosAP
    Public PARAMETROSAP As ElvavelParametrosAP
    Public Lectura As Boolean

    Public StrConexionReport As String
    Public AjusteCuota As Boolean
    Public UsuarioSeg As String
    Private Const MaxReg = 100
    ''' <summary>
    ''' Works by late binding, so cbo can be any control that exposes Text, enabled and
    ''' SelectedIndex. It returns True in every path. An empty Value clears the selection whether or
    ''' not the control is enabled.
    ''' </summary>
    Public Function ListBox_Set(cbo As Object, Value As String, Optional ShowError As Boolean = True) As Boolean
        'carga en cbo el item cuyo texto corresponde a un value
        'dar default el primer valor, y dar error si el rubro no existe
        Dim Enabled As Boolean

        Enabled = cbo.enabled
        If cbo.Text = Value Then
            ListBox_Set = True
        Else
            'Si no esta en el combo
            cbo.Text = Value
            ListBox_Set = True

            If cbo.enabled = False And Value = "" Then
                cbo.SelectedIndex = -1
            End If
            If cbo.enabled = True And Value = "" Then
                cbo.SelectedIndex = -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Requires TipoDocumentosMG to be loaded. It adds only types whose DoctoCanje is not empty.
    ''' Each later item marked "S" overwrites pred, so the last one wins. pred is never reset, so
    ''' the caller's value stays when no item is marked.
    ''' </summary>
    Public Sub ListBox_LoadTDPosAsociado(cbo As Object, Vec As Collection, ByRef pred As String)
        Dim i As Integer
        Dim dbCodigo As String

        For i = 1 To Vec.Count
            If TipoDocumentosMG.DBTipoDoctos(Vec(i).TipoDocto).DoctoCanje <> "" Then
                cbo.Items.Add(Vec(i).TipoDocto)
                If Vec(i).Predeterminado = "S" Then
                    pred = Vec(i).TipoDocto
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds only types marked Vigente. If no item is marked "S" and pred arrives empty, the first
    ''' fiscal type is used. For example, with vigente items A (fiscal) and B (fiscal), neither
    ''' predetermined, pred becomes A.
    ''' </summary>
    Public Sub ListBox_LoadTDPos(cbo As Object, Vec As Collection, ByRef pred As String)
        'carga en cbo los items de un Vector
        Dim i As Integer
        Dim Primerfiscal As String = ""
        Dim dbCodigo As String

        For i = 1 To Vec.Count
            If TipoDocumentosMG.DBTipoDoctos(Vec(i).TipoDocto).Vigente Then
                cbo.Items.Add(Vec(i).TipoDocto)
                If Vec(i).Predeterminado = "S" Then pred = Vec(i).TipoDocto
                If Vec(i).IsFiscal = "S" And Primerfiscal = "" Then
                    Primerfiscal = Vec(i).TipoDocto
                End If

            End If
        Next
        If pred = "" And Primerfiscal <> "" Then
            pred = Primerfiscal
        End If
    End Sub

    ''' <summary>
    ''' The main document always gets the current user, permissions and general parameters before
    ''' saving. The return path also needs DocumentoDV to be fully built beforehand.
    ''' </summary>
    Public Function GuardarDocumento() As Boolean
        'guardar el documento con los pagos. Y verificar si corresponde su ingreso

        Dim Msgs() As String
        DocumentoMG.PermisosParam = ParamSeguridadERP.ApPermisosParam
        DocumentoMG.UsuarioActual = ParamSeguridadERP.ApUsuario
        DocumentoMG.ParamG = ParamgeneralMG
        ' The return document copies its period from the main document. It copies the customer
        ' account only when its type is "Cliente", and the cost center and warehouse only when its
        ' type uses them. Its payment collections are emptied, so it is stored without payments.
        If DocumentoDV Is Nothing = False Then
            DocumentoDV.PermisosParam = ParamSeguridadERP.ApPermisosParam
            DocumentoDV.UsuarioActual = ParamSeguridadERP.ApUsuario
            DocumentoDV.calc = DBcalcDV
            DocumentoDV.ParamG = ParamgeneralMG
            DocumentoDV.Pagos = New Collection
            DocumentoDV.PagosE = New Collection
            DocumentoDV.PagosT = New Collection
            DocumentoDV.PeriodoLibro = DocumentoMG.PeriodoLibro
            If DocumentoDV.CurTipoDocto.TipoCtaCte = "Cliente" Then
                DocumentoDV.IdCtacte = DocumentoMG.IdCtacte
            End If
            If DocumentoDV.CurTipoDocto.CentroCosto Then
                DocumentoDV.CentroCosto = DocumentoMG.CentroCosto
            End If
            If DocumentoDV.CurTipoDocto.Bodega Then
                DocumentoDV.Bodega = DocumentoMG.Bodega
            End If
            MsgBox("Generando " & DocumentoDV.TipoDocto & " número " & DocumentoDV.Numero,
                   vbInformation + vbOKOnly, "Ingreso de movimientos de venta")
            ' The return is stored first. If the main document then fails, the return is deleted
            ' so that no orphan is left. A failed delete only shows a warning, and the function
            ' still returns False.
            If DocumentoDV.SaveDocumento(DocumentoDV) Then
                Msgs = New String() {"Generando ", DocumentoMG.TipoDocto, " número ", DocumentoMG.Numero, ""}
                MsgBox(String.Join("", Msgs), vbInformation + vbOKOnly, "Ingreso de movimientos de venta")
                If DocumentoMG.SaveDocumento(DocumentoMG) Then
                    Msgs = New String() {"Documentos " & vbNewLine,
                                            DocumentoDV.TipoDocto, " número ", DocumentoDV.Numero, vbNewLine,
                                            DocumentoMG.TipoDocto, " número ", DocumentoMG.Numero, " almacenados correctamente"}
                    MsgBox(String.Join("", Msgs), vbInformation + vbOKOnly, "Ingreso de movimientos de venta")
                    SwGuardarPago = True
                    ' Clearing the return set makes the next call take the single-document branch
                    ' unless a new return is built.
                    DocumentoDV = Nothing
                    TipoDocumentosDV = Nothing
                    DBcalcDV = Nothing
                    ProductosDV = Nothing
                    GuardarDocumento = True
                Else
                    DocumentoDV.ParamG = ParamgeneralMG
                    If DocumentoDV.BorrarDocumento(DocumentoDV, True) Then
                    Else
                        MsgBox("No se pudo eliminar " & DocumentoDV.TipoDocto & " número " & DocumentoDV.Numero,
                               vbExclamation + vbOKOnly, "Ingreso de movimientos de venta")
                    End If
                    SwGuardarPago = False
                    GuardarDocumento = False
                End If
            Else
                SwGuardarPago = False
                GuardarDocumento = False
            End If
        Else
            If DocumentoMG.SaveDocumento(DocumentoMG) Then
                SwGuardarPago = True
                DocumentoDV = Nothing
                TipoDocumentosDV = Nothing
                DBcalcDV = Nothing
                ProductosDV = Nothing
                GuardarDocumento = True
            Else
                SwGuardarPago = False
                GuardarDocumento = False
            End If
        End If
    End Function
    Public Sub AsignarIF()
    End Sub
    Public Function AbrirPuertoIF() As Boolean

    End Function

    ''' <summary>
    ''' Uses the system code from ParamSeguridadERP as the registry key. The True/False result of
    ''' GetDatosImp is discarded, so callers must check xImp themselves.
    ''' </summary>
    Public Sub ObtDatosFiscalesRegistro(ByRef xImp As String, ByRef xserie As String)
        GetDatosImp(xImp, xserie, ParamSeguridadERP.ApSistema)
    End Sub

    ''' <summary>
    ''' GetSetting reads the application registry area and returns "" for missing entries. The
    ''' result is True only when a printer code exists, and the serial is not checked.
    ''' </summary>
    Public Function GetDatosImp(ByRef Impresora As String, ByRef Serial As String, varCODPROD As String) As Boolean
        Impresora = GetSetting("Raltaren\" & Trim(varCODPROD), "ImpresoraF", "CodImpresora", "")
        Serial = GetSetting("Raltaren\" & Trim(varCODPROD), "ImpresoraF", "SerialImpresora", "")
        If Impresora = "" Then
            GetDatosImp = False
        Else
            GetDatosImp = True
        End If
    End Function
End Module
