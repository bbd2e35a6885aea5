' Creates destination documents of one document type from pending source documents of another and
' reports the outcome for each source. GenerarDocumentos handles a DataTable of sources in
' batches, grouped by account and reference number or, with ProvLp set, by the groups
' Ejecuta_GenDocLpDD returns, and gathers the outcomes into DTRespuesta. GenerarDocumentosIngDocto
' handles one source given as XML and writes the outcome back into that XML. Both load security
' first and then build the shared DocumentoMG, ParamgeneralMG and TipoDocumentosMG objects that
' every later step reads and rewrites. Each destination document passes through DBRead,
' LeerDocumentosSelecPosteriores, a period check outside ProvLp, and GuardarDocumento, in that
' order.
Option Strict Off
Option Explicit On

Imports welreLix
Imports System.Data.SqlClient


Public Class WIntegracionCore

    ''' <summary>
    ''' Company code. Both generating methods overwrite it from the security parameters, and it is
    ''' pasted as is into the company filter of every query in this class.
    ''' </summary>
    Public EmpresaGL As String
    Public Usuario As String
    ''' <summary>
    ''' Connection used by every query here. The generating methods replace it from the security
    ''' parameters, so ValidaTipoProdTipoDocto, ValidaPeriodoComercial and BuscaDatosGenDoctoPanel
    ''' work only after one of those methods has run or the caller has set it.
    ''' </summary>
    Public ConexionGL As SqlConnection
    ''' <summary>
    ''' Holds the result table of the last GenerarDocumentos run that got past security. A run that
    ''' stops early leaves the previous table in place.
    ''' </summary>
    Public DTRespuesta As DataTable
    ''' <summary>
    ''' Overrides the grid's Agrupar column before processing. "SinAgrupar" sets every row to "N"
    ''' and "Agrupar" sets every row to "S". Any other value keeps the values the grid already has.
    ''' </summary>
    Public ParamAgrupacion As String
    ''' <summary>
    ''' When True, GenerarDocumentos skips the modal result window and only fills DTRespuesta, for
    ''' callers that cannot show a dialog.
    ''' </summary>
    Public ParamNoVentRespuesta As Boolean
    ''' <summary>
    ''' Passed unchanged to FrmResultado when the result window is shown.
    ''' </summary>
    Public RutaComunes As String
    ''' <summary>
    ''' Verification object. It is replaced with a new instance before each source is checked, so
    ''' pVerifOK always belongs to the current source.
    ''' </summary>
    Private Doctos As elvavelComercial
    ''' <summary>
    ''' Switches GenerarDocumentos to grouping by provider through Ejecuta_GenDocLpDD. It also lets
    ''' an origin type without an account type through the check that would otherwise stop the run.
    ''' </summary>
    Public ProvLp As Boolean


    ''' <summary>
    ''' Declared without a return type, so it returns Object. The result is Nothing when security or
    ''' the connection fails and False when the origin has no account type that the destination
    ''' needs. Otherwise it is True when at least one result row is not marked "Error". The grid
    ''' rows are changed in place: DoctoCreado becomes "S" once a row has been handled, and Agrupar
    ''' may be overwritten.
    ''' </summary>
    Public Function GenerarDocumentos(ByVal DTGridDoctos As DataTable, _
                                      ByVal TipoDoctoOrigen As String, _
                                      ByVal TipoDoctoDestino As String, _
                                      ByVal tsistema As String, _
                                       ByVal FechaDocto As Date, _
                                      Optional ByVal fechadss As Boolean = False)


        'Cargamos los parametros del inventario 
        Dim ParamInv As New elvavelParamConfigEmpresa
        Dim PAPROX As New ElvavelParametrosERP


        ' Component, version and system are set on the shared ParamSeguridadERP before
        ' CargarSeguridad, which receives that same object and reads them.
        ParamSeguridadERP.ApComponente = "INGDOCTO"
        ParamSeguridadERP.ApVersion = "7.13.0.0"
        ParamSeguridadERP.ApSistema = "COMERCIAL"


        'Parametros de Seguridad
        If ParamSeguridadERP.CargarSeguridad(ParamSeguridadERP) = False Then
            ' Returns without a value. The caller gets Nothing and no result window is shown.
            Exit Function
        Else

            UsuarioSeg = ParamSeguridadERP.BdUsuarioSeg
            ConexionGL = ParamSeguridadERP.BdConexionNet


            ' A missing connection and a connection with an empty connection string both end the
            ' call the same way as a security failure.
            If IsNothing(ConexionGL) Then Exit Function
            If IIf(IsNothing(ConexionGL.ConnectionString) = True, "", ConexionGL.ConnectionString) = "" Then Exit Function

            'Parametros para Conexiones a BD
            PERMISOSAP = ParamSeguridadERP.PermisosAp
            ' PERMISOSAP and PARAMETROSAP are shared variables outside this class and are
            ' refreshed on every call.
            PARAMETROSAP = PERMISOSAP.Parametros


            EmpresaGL = ParamSeguridadERP.ApEmpresa
            Usuario = ParamSeguridadERP.ApUsuario
            StrConexionReport = ParamSeguridadERP.BdStrConexionODBC


            'Definimos la clase documento 
            DocumentoMG = New elvavelBLPOSCore.elvavelDocumento
            DocumentoMG.Empresa = EmpresaGL
            DocumentoMG.Usuario = Usuario
            DocumentoMG.ConexionGL = ConexionGL
            DocumentoMG.NombreAPP = "Ingreso de movimientos de Venta"


            'Consultamos los permisos del usuario que tienen 
            DocumentoMG.PermisoDSL = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "DSL") = 0, False, True)
            DocumentoMG.PermisoSUPER = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "super") = 0, False, True)

            Dim Direccion As Integer
            Dim PosComa As Integer
            Dim PermDSlDesc As String


            Direccion = InStr(ParamSeguridadERP.ApPermisosParam, "DSL")

            If Direccion <> 0 Then
                ' Takes the text that follows "DSL", up to the next comma. For "DSL15" this is
                ' "15". It is used only if IsNumeric accepts it; otherwise 0 is stored.
                PermDSlDesc = Mid(ParamSeguridadERP.ApPermisosParam, Direccion + 3)
                PosComa = InStr(PermDSlDesc, ",")

                If PosComa = 0 Then
                    DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(PermDSlDesc, 1, Len(PermDSlDesc))) = True, Mid(PermDSlDesc, 1, Len(PermDSlDesc)), 0)
                Else
                    ' With a comma the digits stop at it. For "DSL10,super", PermDSlDesc is
                    ' "10,super", PosComa is 3, and Mid(…, 1, 2) gives "10".
                    DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(PermDSlDesc, 1, PosComa - 1)) = True, Mid(PermDSlDesc, 1, PosComa - 1), 0)
                End If
            End If

            ParamgeneralMG = New elvavelBLPOSCore.ElvavelParamGenerales
            ParamgeneralMG.Empresa = EmpresaGL
            ParamgeneralMG.ConexionGL = ConexionGL

            ' ParamComercialMG and DBcalcMG are shared objects. DBcalcMG is created again for each
            ' destination document further down.
            ParamComercialMG = New elvavelComercial
            ParamComercialMG.Empresa = EmpresaGL
            ParamComercialMG.ConexionGL = ConexionGL

            DBcalcMG = New DBCAlc
            TipoDocumentosMG = New elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDocumentosMG.ConexionGL = ConexionGL
            TipoDocumentosMG.Empresa = EmpresaGL


            'Incializamos las clases externas que necesita el documento, estas son inventario y banco
            DocumentoMG.InicializaClasesExternas()

            ConexionGL = ParamgeneralMG.ConexionGL
            EmpresaGL = ParamgeneralMG.Empresa

            'Inicializamos los parametros y documentos 
            ProductosMG = New elvavelBLPOSCore.elvavelDocumentoD

            DocumentoMG.FCtacte = New elvavelBLPOSCore.ElvavelCtaCte
            DocumentoMG.FCtacte.Empresa = DocumentoMG.Empresa
            DocumentoMG.FCtacte.ConexionGL = DocumentoMG.ConexionGL

            ' The cash movement id is copied from CurCajaPOS after InicializaClasesExternas has
            ' run.
            DocumentoMG.IdMovCaja = DocumentoMG.CurCajaPOS.IdMov
            DocumentoMG.EsSap = ParamgeneralMG.ConexionSap
            DocumentoMG.EmpresaSap = ParamgeneralMG.EmpresaSap


            ParamgeneralMG.Empresa = EmpresaGL
            ParamgeneralMG.usuario = Usuario
            ParamgeneralMG.NomSeg = UsuarioSeg
            ' Empresa, usuario and NomSeg are set before InicializacionParametrosComercial.
            ' ParamgeneralMG is then handed to DocumentoMG before IniciaLizacionDatos, and
            ' ParidadBimoneda and Tabcod are copied only after both have run.
            ParamgeneralMG.InicializacionParametrosComercial()

            DocumentoMG.ParamG = ParamgeneralMG

            DocumentoMG.IniciaLizacionDatos()
            DocumentoMG.ParidadBimoneda = ParamgeneralMG.ParidadBimoneda
            DocumentoMG.ParamComercial.Tabcod = ParamgeneralMG.Tabcod
            TipoDocumentosMG.ParamGeneral = ParamgeneralMG

            TipoDocumentosMG.LeerTipoDoctosSistema(TipoDocumentosMG, Usuario, "(TODOS)")


            Dim SinAuxiliar As Boolean

            SinAuxiliar = False
            DocumentoMG.SysAllowMontosCliente = True

            ' The collection walked here is taken once, when the loop starts. Reassigning
            ' DocumentoMG.DbTipoDocto inside the loop does not change what is walked, but after
            ' the loop the property holds the last type until it is replaced below.
            For Each itemDTipoDoc As elvavelBLPOSCore.ElvavelTipoDocumento In DocumentoMG.DbTipoDocto.DBTipoDoctos
                DocumentoMG.DbTipoDocto = itemDTipoDoc
                ' Any single customer type with a positive amount factor sum and SegEnabled False
                ' turns SysAllowMontosCliente off for the whole run. For example, FactorMonto 1
                ' plus FactorMontoProyectado 0 gives 1, which is greater than 0.
                If (DocumentoMG.DbTipoDocto.FactorMonto + DocumentoMG.DbTipoDocto.FactorMontoProyectado) > 0 And DocumentoMG.DbTipoDocto.SegEnabled = False Then
                    If DocumentoMG.DbTipoDocto.Cliente = True Then
                        DocumentoMG.SysAllowMontosCliente = False
                    End If
                End If
                If DocumentoMG.DbTipoDocto.IsAuxContab = True Then
                    SinAuxiliar = True
                End If
            Next

            ' When no loaded type has IsAuxContab, FechaContab is set to the first day of 1900.
            ' Day and month are both 01, so CDate reads this text the same way in any day/month
            ' order.
            If SinAuxiliar = False Then
                ParamgeneralMG.FechaContab = CDate("01/01/1900")
            End If

            TipoDocumentosMG.DBTipoDoctoActual.Clear()
            ' Only the origin type stays in DBTipoDoctoActual, stored under its own code. Item
            ' raises an exception if the origin code is not among the loaded types. The
            ' detallesimple value read below for each verification comes from this single entry.
            TipoDocumentosMG.DBTipoDoctoActual.Add(TipoDocumentosMG.DBTipoDoctos.Item(TipoDoctoOrigen), TipoDoctoOrigen)


            'copiamos todos los datos de los tipos de documentos al documento 
            DocumentoMG.DbTipoDocto = TipoDocumentosMG
            ' Fills DBTipoDoctosPost with the types that can follow the origin. The destination is
            ' looked up there, so a destination that is not allowed after the origin fails on that
            ' lookup.
            TipoDocumentosMG.LeerTipoDoctosPosterior(TipoDocumentosMG, TipoDoctoOrigen, Usuario)
            Dim TipoDoctoActMG As elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDoctoActMG = TipoDocumentosMG.DBTipoDoctoActual.Item(TipoDoctoOrigen)

            Dim TipoDoctoPostMG As elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDoctoPostMG = TipoDocumentosMG.DBTipoDoctosPost.Item(TipoDoctoDestino)

            ' The check is skipped under ProvLp, because in that path the account comes from the
            ' Prov column of each group rather than from the origin document.
            If TipoDoctoActMG.TipoCtaCte = "" And TipoDoctoPostMG.TipoCtaCte <> "" And ProvLp = False Then
                MsgBox("Documento de origen (" & TipoDoctoOrigen & "), no posee configuración de cuenta corriente. Esta configuración es requerida para generar del documento destino (" & TipoDoctoDestino & ")", MsgBoxStyle.Critical, "Comercial")
                Return False
            End If

            ' Holds the source rows of the batch currently being built. It is passed to
            ' LeerDocumentosSelecPosteriores and then stamped with the outcome. It uses the same
            ' ten columns as the two response tables, because ImportRow matches columns by name.
            Dim DTError As New DataTable
            DTError.Columns.Add("TipoDocto")
            DTError.Columns.Add("Correlativo")
            DTError.Columns.Add("Numero")
            DTError.Columns.Add("IDCtaCte")
            DTError.Columns.Add("Agrupar")
            DTError.Columns.Add("DoctoCreado")
            DTError.Columns.Add("TipoDoctoDestino")
            DTError.Columns.Add("NumeroDestino")
            DTError.Columns.Add("FechaDestino")
            DTError.Columns.Add("CorrelativoDestino")

            ' Final result table, one row per source. It is shown in the result window, stored in
            ' DTRespuesta and used to compute the return value.
            Dim dtRespuestaUltima As New DataTable
            dtRespuestaUltima.Columns.Add("TipoDocto")
            dtRespuestaUltima.Columns.Add("Correlativo")
            dtRespuestaUltima.Columns.Add("Numero")
            dtRespuestaUltima.Columns.Add("IDCtaCte")
            dtRespuestaUltima.Columns.Add("Agrupar")
            dtRespuestaUltima.Columns.Add("DoctoCreado")
            dtRespuestaUltima.Columns.Add("TipoDoctoDestino")
            dtRespuestaUltima.Columns.Add("NumeroDestino")
            dtRespuestaUltima.Columns.Add("FechaDestino")
            dtRespuestaUltima.Columns.Add("CorrelativoDestino")

            ' Collects sources rejected during verification. They are appended after the processed
            ' sources, so they appear last in the result.
            Dim dtRespuestaDeta As New DataTable
            dtRespuestaDeta.Columns.Add("TipoDocto")
            dtRespuestaDeta.Columns.Add("Correlativo")
            dtRespuestaDeta.Columns.Add("Numero")
            dtRespuestaDeta.Columns.Add("IDCtaCte")
            dtRespuestaDeta.Columns.Add("Agrupar")
            dtRespuestaDeta.Columns.Add("DoctoCreado")
            dtRespuestaDeta.Columns.Add("TipoDoctoDestino")
            dtRespuestaDeta.Columns.Add("NumeroDestino")
            dtRespuestaDeta.Columns.Add("FechaDestino")
            dtRespuestaDeta.Columns.Add("CorrelativoDestino")


            ' Comma list of every grid correlativo, for example "101,102,". Only the ProvLp path
            ' uses it.
            Dim strCorrelativos As String = ""
            ' Becomes True when LeerDocumentosSelecPosteriores does not reply "1". It is reset to
            ' False after each successful DBRead, and while True the save is skipped.
            Dim PrimeraVuelta As Boolean = False
            Dim Unico As Integer = 0

            Dim FilaDoc As Object
            ' Verification pass over every grid row. Any row that ends it with DoctoCreado "S" is
            ' left out of the later processing loop.
            For Each FilaDoc In DTGridDoctos.Rows
                ' A new elvavelComercial is created for every row, so no verification result carries
                ' over from the previous source.
                Doctos = New elvavelComercial
                Doctos.ConexionGL = ConexionGL
                Doctos.Empresa = EmpresaGL

                'Agregamos en formato ingreso de movimiento de venta 
                strCorrelativos = strCorrelativos & FilaDoc("correlativo").ToString & ","
                'Generamos el data table con todos los documentos 
                Doctos.DtGrDoctos = New DataTable
                Doctos.EsSap = False
                Doctos.DSimple = TipoDocumentosMG.DBTipoDoctoActual(1).detallesimple

                ' Fills Doctos.pVerifOK for this source type and correlativo.
                Doctos.VerificarDoctoPendiente(Usuario, Doctos, FilaDoc("tipodocto"), FilaDoc("correlativo"))


                If Doctos.pVerifOK = False Then
                    FilaDoc("DoctoCreado") = "No Creado - Documento No Pendiente"
                    FilaDoc("TipoDoctoDestino") = "Error"
                    dtRespuestaDeta.ImportRow(FilaDoc)
                    ' The row is copied to dtRespuestaDeta first, so the copy keeps the error
                    ' text. The grid row itself is then marked "S" so the processing loop skips
                    ' it.
                    FilaDoc("DoctoCreado") = "S"
                Else
                    ' The test depends only on the destination type. When AsignaNumero is False,
                    ' every verified row gets the same rejection.
                    If TipoDocumentosMG.DBTipoDoctos(TipoDoctoDestino).AsignaNumero = False Then
                        FilaDoc("DoctoCreado") = "No Creado - Documento posterior solicita ingreso de número."
                        FilaDoc("TipoDoctoDestino") = "Error"
                        dtRespuestaDeta.ImportRow(FilaDoc)
                        FilaDoc("DoctoCreado") = "S"
                    End If
                End If

            Next

            ' Runs over all rows, including rejected ones. Rejected rows are still skipped
            ' afterwards because of their "S" mark.
            If ParamAgrupacion = "SinAgrupar" Then
                For Each FilaDoc In DTGridDoctos.Rows
                    FilaDoc("Agrupar") = "N"
                Next
            ElseIf ParamAgrupacion = "Agrupar" Then
                For Each FilaDoc In DTGridDoctos.Rows
                    FilaDoc("Agrupar") = "S"
                Next
            End If

            ' These four variables are filled only in the loop without ProvLp. Under ProvLp they
            ' stay Nothing, which VB compares as "": the grouping flag passed down is False, no
            ' RefCorrelativo is assigned, and RefTipoDocto and RefNumero are set to Nothing.
            Dim Agrupar As String
            Dim refCorrelativo As String
            Dim RefNumero As String
            Dim RefTipoDocto As String

            If ProvLp = True Then

                'Generamos el detalle con todos los correlativos de los pedidos a procesar en grid 
                Dim selD As String = ""
                Dim todoBien As Boolean = False
                Dim FechaProceso As Date


                ' Drops the trailing comma, so "101,102," becomes "101,102". With an empty grid
                ' the string is empty and Left receives -1, which raises an exception.
                strCorrelativos = Left(strCorrelativos, strCorrelativos.Length - 1)

                ' A FechaDocto of the first day of 1900 means the caller gave no date, and today's
                ' date is used instead.
                If FechaDocto = CDate("01/01/1900") Then
                    FechaProceso = Now.Date
                Else
                    FechaProceso = FechaDocto
                End If



                ' Returns one row per source line, each with a group number in Doc, the provider
                ' in Prov and the origin type, correlativo and number. Each group becomes one
                ' destination document.
                Dim dtMaxDoc As DataTable = TipoDocumentosMG.Ejecuta_GenDocLpDD(TipoDocumentosMG, TipoDoctoOrigen, TipoDoctoDestino, strCorrelativos, FechaProceso)

                If Not dtMaxDoc Is Nothing AndAlso dtMaxDoc.Rows.Count > 0 Then

                    ' Groups are walked from 1 to the highest Doc value. CopyToDataTable raises an
                    ' exception for a number in that range that has no rows, so the groups must be
                    ' numbered without gaps.
                    Dim tMax As Integer = CInt(dtMaxDoc.Compute("MAX(Doc)", ""))
                    For i As Integer = 1 To tMax

                        Dim dtMaxGen As DataTable = Nothing
                        dtMaxGen = dtMaxDoc.Select("Doc=" & i.ToString).CopyToDataTable

                        ' Only the first row of the group supplies the provider for the whole
                        ' document.
                        selD = dtMaxGen.Rows(0)("Prov").ToString

                        Dim row As DataRow

                        ' With no provider, nothing is read or saved. The code falls through to
                        ' the generic failure rows at the end of the group, which show this
                        ' message.
                        If selD = "" Then
                            DocumentoMG.MsgErrorInt = "No se ha logrado asignar un proveedor para este documento, verifique configuración de lista de precios y tabla Gen_Doc_LP "
                        Else
                            ' Each destination document gets a new DBCAlc. It is attached as
                            ' DocumentoMG.calc just before DBRead.
                            DBcalcMG = New DBCAlc
                            TipoDocumentosMG.ParamGeneral = New elvavelBLPOSCore.ElvavelParamGenerales
                            TipoDocumentosMG.ParamGeneral = ParamgeneralMG

                            ' DocumentoMG is reused for every destination document, so the number
                            ' of the previous one is blanked before this one is read.
                            DocumentoMG.Numero = ""
                            DocumentoMG.DbTipoDocto = TipoDocumentosMG
                            DocumentoMG.ParamG = ParamgeneralMG
                            ' The CurTipoDocto checks below run after TipoDocto has been set to
                            ' the destination.
                            DocumentoMG.TipoDocto = TipoDoctoDestino
                            DocumentoMG.FechaDS = fechadss

                            ' Without a caller date, only FechaSel is set to today and Def_Fecha
                            ' keeps whatever value it already had. With a date, both take it.
                            If FechaDocto = CDate("01/01/1900") Then
                                DocumentoMG.FechaSel = Now.Date
                            Else
                                DocumentoMG.FechaSel = FechaDocto
                                DocumentoMG.Def_Fecha = FechaDocto
                            End If

                            DocumentoMG.Fecha = DocumentoMG.FechaSel

                            ' Before DBRead, only provider-type destinations get the account. Any
                            ' other type has Proveedor, Cliente and TipoCtaCte cleared.
                            If DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                                DocumentoMG.Proveedor = selD
                                DocumentoMG.Cliente = ""
                                ' ctacte is set only for destination types that are not
                                ' DoctoPropio. TipoDocto was just set to the destination code, so
                                ' the second condition fails only when that code is empty.
                                If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                    DocumentoMG.ctacte = selD
                                End If
                                DocumentoMG.IdCtacte = selD
                            Else
                                DocumentoMG.Proveedor = ""
                                DocumentoMG.Cliente = ""
                                DocumentoMG.TipoCtaCte = ""
                            End If

                            DocumentoMG.calc = DBcalcMG

                            ' The destination's lines are loaded and saved only when DBRead(True)
                            ' returns True. Otherwise the generic failure rows are written with
                            ' MsgErrorInt.
                            If DocumentoMG.DBRead(True) Then
                                PrimeraVuelta = False
                                Unico = Unico + 1

                                If Unico = 1 Then
                                    todoBien = True
                                Else
                                    todoBien = False
                                End If

                                'Agregamos los documentos destino

                                If DocumentoMG.LeerDocumentosSelecPosteriores(dtMaxGen, DocumentoMG, DTError, IIf(Agrupar = "S", True, False), todoBien, False) <> "1" Then
                                    ' A reply of "0" (nothing to add) or "2" (a read failed) makes the
                                    ' call fall through to the generic failure rows, which carry
                                    ' MsgErrorInt.
                                    PrimeraVuelta = True
                                Else

                                    ' In this branch PrimeraVuelta is still False from the
                                    ' successful DBRead, so this block always runs here.
                                    If PrimeraVuelta = False Then
                                        ' The account is set again after the lines are loaded,
                                        ' this time for customer types as well as provider types.
                                        If DocumentoMG.CurTipoDocto.TipoCtaCte = "CLIENTE" Then
                                            DocumentoMG.Cliente = selD
                                            DocumentoMG.Proveedor = ""

                                            DocumentoMG.IdCtacte = selD
                                            If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                                DocumentoMG.ctacte = selD
                                            End If
                                        ElseIf DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                                            DocumentoMG.Proveedor = selD
                                            DocumentoMG.Cliente = ""

                                            DocumentoMG.IdCtacte = selD
                                            If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                                DocumentoMG.ctacte = selD
                                            End If
                                        Else
                                            DocumentoMG.Proveedor = ""
                                            DocumentoMG.Cliente = ""
                                        End If

                                        ' With neither customer nor provider, the account id and
                                        ' account type are cleared. Otherwise IdCtacte is set
                                        ' again to the group's provider.
                                        If (DocumentoMG.Proveedor = "" And DocumentoMG.Cliente = "") = True Then
                                            DocumentoMG.IdCtacte = ""
                                            DocumentoMG.TipoCtaCte = ""
                                        Else
                                            DocumentoMG.IdCtacte = selD
                                        End If

                                        ' Cargamos los datos asociados a la referencia . 
                                        If refCorrelativo <> "" Then
                                            ' Under ProvLp refCorrelativo is Nothing, so this
                                            ' parse is skipped. Double.Parse uses the current
                                            ' culture and raises an exception on text that is not
                                            ' a number.
                                            DocumentoMG.RefCorrelativo = Double.Parse(refCorrelativo)
                                        End If

                                        DocumentoMG.RefTipoDocto = RefTipoDocto
                                        DocumentoMG.RefNumero = RefNumero

                                        ' Cleared just before the save, so a failure row shows
                                        ' only the message set while saving.
                                        DocumentoMG.MsgErrorInt = ""

                                        ' On success, each source row of the group gets a result
                                        ' row with the new document's type, number, date and
                                        ' correlativo.
                                        If GuardarDocumento() Then

                                            'Agregamos a la tabla de Respuesta

                                            'En caso que guarde sin error realizamos la asignación del data table

                                            For Each FilaDoc In dtMaxGen.Rows
                                                row = dtRespuestaUltima.NewRow
                                                row("TipoDocto") = FilaDoc.Item("TipoDoctoOrigen")
                                                row("Correlativo") = FilaDoc.Item("CorrelativoOrigen")
                                                row("Numero") = FilaDoc.Item("NumeroOrigen")
                                                row("DoctoCreado") = "Creado Correctamente"
                                                row("TipoDoctoDestino") = DocumentoMG.TipoDocto
                                                row("NumeroDestino") = DocumentoMG.Numero
                                                row("FechaDestino") = DocumentoMG.Fecha
                                                row("CorrelativoDestino") = DocumentoMG.Correlativo
                                                ' A source number is recorded only once per
                                                ' destination number. For example, two group rows
                                                ' with origin number 500 produce a single "Creado"
                                                ' row for that destination.
                                                If dtRespuestaUltima.Compute("Count(TipoDocto)", "NumeroDestino='" & DocumentoMG.Numero & "' and numero= '" & FilaDoc.Item("NumeroOrigen") & "' ") = 0 Then
                                                    dtRespuestaUltima.Rows.Add(row)
                                                End If
                                            Next

                                        Else

                                            ' Save failure. Every source row of the group is
                                            ' reported with the message from the save.
                                            For Each FilaDoc In dtMaxGen.Rows
                                                row = dtRespuestaUltima.NewRow
                                                row("TipoDocto") = FilaDoc.Item("TipoDoctoOrigen")
                                                row("Correlativo") = FilaDoc.Item("CorrelativoOrigen")
                                                row("Numero") = FilaDoc.Item("NumeroOrigen")
                                                row("DoctoCreado") = "No Creado - " & DocumentoMG.MsgErrorInt
                                                row("TipoDoctoDestino") = "Error"
                                                row("NumeroDestino") = ""
                                                row("FechaDestino") = ""
                                                row("CorrelativoDestino") = ""
                                                ' Failure rows are kept unique by source number and
                                                ' message text, so the same source failing the same
                                                ' way in another group is not listed twice.
                                                If dtRespuestaUltima.Compute("Count(TipoDocto)", "Numero='" & FilaDoc.Item("numeroOrigen") & "' and DoctoCreado='" & row("DoctoCreado") & "' ") = 0 Then
                                                    dtRespuestaUltima.Rows.Add(row)
                                                End If
                                            Next

                                        End If

                                    End If

                                    ' Skips the generic failure block below. That block is reached
                                    ' only when no provider was found, DBRead failed, or
                                    ' LeerDocumentosSelecPosteriores replied "0" or "2".
                                    Continue For

                                End If

                            End If

                        End If

                        ' Generic failure rows for the group, reached only by the cases listed in
                        ' the comment above the Continue For. They carry the current MsgErrorInt,
                        ' which may be empty.
                        For Each FilaDoc In dtMaxGen.Rows
                            row = dtRespuestaUltima.NewRow
                            row("TipoDocto") = FilaDoc.Item("TipoDoctoOrigen")
                            row("Correlativo") = FilaDoc.Item("CorrelativoOrigen")
                            row("Numero") = FilaDoc.Item("NumeroOrigen")
                            row("DoctoCreado") = "No Creado - " & DocumentoMG.MsgErrorInt
                            row("TipoDoctoDestino") = "Error"
                            row("NumeroDestino") = ""
                            row("FechaDestino") = ""
                            row("CorrelativoDestino") = ""
                            If dtRespuestaUltima.Compute("Count(TipoDocto)", "Numero='" & FilaDoc.Item("numeroOrigen") & "' and DoctoCreado='" & row("DoctoCreado") & "' ") = 0 Then
                                dtRespuestaUltima.Rows.Add(row)
                            End If
                        Next

                    Next

                End If

            Else
                ' Batch path. Each row that is still pending starts a batch, either alone or
                ' together with the rows that match it.
                Dim selD As String
                Dim todoBien As Boolean
                Dim SinMensajeErrores As Boolean

                For Each FilaDoc In DTGridDoctos.Rows

                    ' All five columns must exist in the grid. Their values are read before the
                    ' pending check, so they are read for skipped rows too.
                    selD = FilaDoc("idctacte")
                    Agrupar = FilaDoc("Agrupar")
                    RefTipoDocto = FilaDoc("RefTipoDocto")
                    refCorrelativo = FilaDoc("RefCorrelativo")
                    RefNumero = FilaDoc("RefNumero")

                    ' Rows marked "S" were rejected during verification or already joined an
                    ' earlier batch.
                    If FilaDoc("DoctoCreado") <> "S" Then

                        ' Grouping collects every pending row with the same account and RefNumero,
                        ' the current row included, whatever that row's own Agrupar value is. For
                        ' example, rows A and B for account 10 with reference R1 form one batch,
                        ' and row C for account 10 with reference R2 forms a later batch.
                        If Agrupar = "S" Then
                            For Each itemDoc2 As Object In DTGridDoctos.Rows
                                If itemDoc2("DoctoCreado") <> "S" Then
                                    If itemDoc2("idctacte") = selD And itemDoc2("RefNumero") = RefNumero Then
                                        DTError.ImportRow(itemDoc2)
                                        itemDoc2("DoctoCreado") = "S"
                                    End If
                                End If
                            Next
                        Else
                            ' Without grouping the batch holds just this row.
                            DTError.ImportRow(FilaDoc)
                            FilaDoc("DoctoCreado") = "S"
                        End If

                        DBcalcMG = New DBCAlc
                        TipoDocumentosMG.ParamGeneral = New elvavelBLPOSCore.ElvavelParamGenerales
                        TipoDocumentosMG.ParamGeneral = ParamgeneralMG

                        DocumentoMG.Numero = ""
                        DocumentoMG.DbTipoDocto = TipoDocumentosMG
                        DocumentoMG.ParamG = ParamgeneralMG
                        DocumentoMG.TipoDocto = TipoDoctoDestino
                        DocumentoMG.FechaDS = fechadss

                        If FechaDocto = CDate("01/01/1900") Then
                            DocumentoMG.FechaSel = Now.Date
                        Else
                            DocumentoMG.FechaSel = FechaDocto
                            DocumentoMG.Def_Fecha = FechaDocto
                        End If

                        ' Unlike the ProvLp path, customer-type destinations also get the account
                        ' here, before DBRead.
                        If DocumentoMG.CurTipoDocto.TipoCtaCte = "CLIENTE" Then
                            DocumentoMG.Cliente = selD
                            DocumentoMG.Proveedor = ""

                            DocumentoMG.IdCtacte = selD
                            If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                DocumentoMG.ctacte = selD
                            End If
                        ElseIf DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                            DocumentoMG.Proveedor = selD
                            DocumentoMG.Cliente = ""

                            If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                DocumentoMG.ctacte = selD
                            End If
                            DocumentoMG.IdCtacte = selD
                        Else
                            DocumentoMG.Proveedor = ""
                            DocumentoMG.Cliente = ""
                            DocumentoMG.TipoCtaCte = ""
                        End If

                        DocumentoMG.calc = DBcalcMG

                        If DocumentoMG.DBRead(True) Then
                            PrimeraVuelta = False
                            Unico = Unico + 1

                            If Unico = 1 Then
                                todoBien = True
                            Else
                                todoBien = False
                            End If

                            'Cargamos el datatable con los DT
                            If DocumentoMG.LeerDocumentosSelecPosteriores(DocumentoMG, DTError, IIf(Agrupar = "S", True, False), todoBien, False) <> "1" Then
                                ' The save is skipped, and no result row is written for this
                                ' batch.
                                PrimeraVuelta = True
                            End If

                            ' When LeerDocumentosSelecPosteriores replies "0" or "2", nothing is saved.
                            ' No response row is written for this batch before DTError is cleared.
                            If PrimeraVuelta = False Then
                                If DocumentoMG.CurTipoDocto.TipoCtaCte = "CLIENTE" Then
                                    DocumentoMG.Cliente = selD
                                    DocumentoMG.Proveedor = ""

                                    DocumentoMG.IdCtacte = selD
                                    If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                        DocumentoMG.ctacte = selD
                                    End If
                                ElseIf DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                                    DocumentoMG.Proveedor = selD
                                    DocumentoMG.Cliente = ""

                                    DocumentoMG.IdCtacte = selD
                                    If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                                        DocumentoMG.ctacte = selD
                                    End If
                                Else
                                    DocumentoMG.Proveedor = ""
                                    DocumentoMG.Cliente = ""
                                End If

                                If (DocumentoMG.Proveedor = "" And DocumentoMG.Cliente = "") = True Then
                                    DocumentoMG.IdCtacte = ""
                                    DocumentoMG.TipoCtaCte = ""
                                Else
                                    DocumentoMG.IdCtacte = selD
                                End If

                                ' Cargamos los datos asociados a la referencia . 
                                If refCorrelativo <> "" Then
                                    ' An empty grid value leaves RefCorrelativo as DocumentoMG
                                    ' held it from an earlier batch. Non-numeric text raises an
                                    ' exception from Double.Parse.
                                    DocumentoMG.RefCorrelativo = Double.Parse(refCorrelativo)
                                End If

                                DocumentoMG.RefTipoDocto = RefTipoDocto
                                DocumentoMG.RefNumero = RefNumero

                                DocumentoMG.MsgErrorInt = ""

                                'Verificar que la fecha indicada corresponda a algun período abierto en el
                                'comercial.

                                SinMensajeErrores = False
                                ' The period code is the document date as year and two-digit
                                ' month, so every day of a month maps to the same period row.
                                If ValidaPeriodoComercial(DocumentoMG.Fecha) = False Then
                                    ' Every row of the batch is reported as outside an open
                                    ' period. SinMensajeErrores True then stops both the save and
                                    ' the generic failure rows.
                                    For Each row As DataRow In DTError.Rows
                                        row("DoctoCreado") = "No Creado - Fecha asignada no corresponde a un período abierto en comercial."
                                        row("TipoDoctoDestino") = "Error"
                                        row("NumeroDestino") = ""
                                        row("FechaDestino") = ""
                                        row("CorrelativoDestino") = ""
                                        dtRespuestaUltima.ImportRow(row)
                                        SinMensajeErrores = True
                                    Next
                                End If

                                ' AndAlso keeps GuardarDocumento from running when the period
                                ' check has already failed.
                                If SinMensajeErrores = False AndAlso GuardarDocumento() Then
                                    'Agregamos a la tabla de Respuesta

                                    'En caso que guarde sin error realizamos la asignación del data table

                                    Dim row As DataRow


                                    'agregamos los detalles al data table  

                                    For Each row In DTError.Rows
                                        'Verificamos que el detalle que se encontró 
                                        If ValidaTipoProdTipoDocto(row("TipoDocto"), DocumentoMG.TipoDocto, row("numero"), DocumentoMG.Numero) = True Then
                                            ' ValidaTipoProdTipoDocto confirms that the saved
                                            ' document has a line that traces back to this source.
                                            ' In a grouped batch, a source without such a line
                                            ' gets the incompatible-products message even though
                                            ' the destination document was saved.
                                            row("DoctoCreado") = "Creado Correctamente"
                                            row("TipoDoctoDestino") = DocumentoMG.TipoDocto
                                            row("NumeroDestino") = DocumentoMG.Numero
                                            row("FechaDestino") = DocumentoMG.Fecha
                                            row("CorrelativoDestino") = DocumentoMG.Correlativo
                                            dtRespuestaUltima.ImportRow(row)
                                        Else

                                            ' TipoDoctoDestino is left empty rather than "Error",
                                            ' so this row still counts toward a True return value.
                                            row("DoctoCreado") = "No se creó documento de destino. Documento de origen no posee productos compatibles con el tipo de documento de destino."
                                            row("TipoDoctoDestino") = ""
                                            row("NumeroDestino") = ""
                                            row("FechaDestino") = ""
                                            row("CorrelativoDestino") = ""
                                            dtRespuestaUltima.ImportRow(row)

                                        End If

                                    Next

                                Else
                                    ' The save failed. Every batch row is reported with the save
                                    ' message.
                                    If SinMensajeErrores = False Then
                                        For Each row As DataRow In DTError.Rows
                                            row("DoctoCreado") = "No Creado - " & DocumentoMG.MsgErrorInt
                                            row("TipoDoctoDestino") = "Error"
                                            row("NumeroDestino") = ""
                                            row("FechaDestino") = ""
                                            row("CorrelativoDestino") = ""
                                            dtRespuestaUltima.ImportRow(row)
                                        Next
                                    End If
                                End If

                            End If
                        Else
                            ' DBRead failed. Every batch row is reported with the message DBRead
                            ' left in MsgErrorInt.
                            For Each row As DataRow In DTError.Rows
                                row("DoctoCreado") = "No Creado - " & DocumentoMG.MsgErrorInt
                                row("TipoDoctoDestino") = "Error"
                                row("NumeroDestino") = ""
                                row("FechaDestino") = ""
                                row("CorrelativoDestino") = ""
                                dtRespuestaUltima.ImportRow(row)
                            Next
                        End If
                        ' Empties the batch so the next pending row starts a fresh one. The
                        ' outcomes were already copied into dtRespuestaUltima by ImportRow.
                        DTError.Clear()

                    End If
                Next

            End If

            'Cargamos el datatable con los datos elaborados en el otro dt

            Dim Fila As Object

            ' Rows rejected during verification go after the processed ones.
            For Each Fila In dtRespuestaDeta.Rows
                dtRespuestaUltima.ImportRow(Fila)
            Next


            Dim ConError As Boolean = False

            For Each Fila In dtRespuestaUltima.Rows
                ' Any row not marked "Error" sets the result to True. That includes successful
                ' rows and incompatible-product rows. An empty result gives False.
                If Fila("TipoDoctoDestino") <> "Error" Then
                    ConError = True
                    Exit For
                End If
            Next

            If ParamNoVentRespuesta = False Then
                ' The window is modal, so the method does not continue until the user closes it.
                GenerarVentanaRespuesta(dtRespuestaUltima)
            End If

            DTRespuesta = dtRespuestaUltima

            Return ConError

        End If

    End Function


    ''' <summary>
    ''' Returns True when the destination document with the given type and number has at least one
    ''' line whose CorrelativoOrigen points to a document of the given origin type and number. The
    ''' inner query picks the destination's lines and the outer join finds their origin documents.
    ''' Single quotes in the four arguments are doubled before they are pasted into the query.
    ''' </summary>
    Public Function ValidaTipoProdTipoDocto(ByVal TDoctoOrigen As String, ByVal TDoctoDestino As String, ByVal NumeroDoctoOrigen As String, ByVal NumeroDoctoDestino As String) As Boolean


        Dim VsqlFunc As New VSQL


        Dim Reader As SqlClient.SqlDataReader
        Dim sExec As String

        ' Opens on the shared ConexionGL, so a generating call or the caller must have set it
        ' first.
        VsqlFunc.Open(ConexionGL, Nothing)
        VsqlFunc.ClearParameter()


        sExec = "SELECT docx.Empresa, docx.Numero, docx.TipoDocto, X.TipoDocto 'DoctoDestino'" & _
                " FROM" & _
                " (SELECT DOC.Empresa, DOCD.TipoDocto, DOCD.TipoDoctoOrigen, DOCD.CorrelativoOrigen, DOC.Fecha" & _
                " FROM DOCUMENTO DOC" & _
                " INNER JOIN DocumentoD DOCD ON DOC.Empresa = DOCD.Empresa AND DOC.TipoDocto = DOCD.TipoDocto AND DOC.Correlativo = DOCD.Correlativo AND DOC.Fecha = DOCD.Fecha" & _
                " WHERE DOC.Empresa = '$EMPRESAFLEX$' AND DOC.TipoDocto = '$TDOCTODESTINO$' AND DOC.Numero = '$NUMERODOCTODESTINO$') as X" & _
                " INNER JOIN Documento docx on docx.Empresa = X.Empresa and docx.Correlativo = X.CorrelativoOrigen" & _
                " WHERE docx.TipoDocto = '$TDOCTOORIGEN$' AND docx.Numero = '$NUMERODOCTOORIGEN$' "


        sExec = Replace(sExec, "$EMPRESAFLEX$", EmpresaGL)
        sExec = Replace(sExec, "$TDOCTODESTINO$", Replace(TDoctoDestino, "'", "''"))
        sExec = Replace(sExec, "$NUMERODOCTODESTINO$", Replace(NumeroDoctoDestino, "'", "''"))
        sExec = Replace(sExec, "$TDOCTOORIGEN$", Replace(TDoctoOrigen, "'", "''"))
        sExec = Replace(sExec, "$NUMERODOCTOORIGEN$", Replace(NumeroDoctoOrigen, "'", "''"))

        VsqlFunc.tSql = sExec
        Reader = VsqlFunc.ExecuteSql()

        ' Only the presence of a row matters. The reader is closed on both paths before returning.
        If Not Reader.HasRows Then
            Reader.Close()
            Return False
        Else
            Reader.Close()
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True when gen_tabcod holds a 'config.periodo' row for this company whose code is the
    ''' date's year and two-digit month and whose texto1 has 'S' as its second character. SQL
    ''' Server's SUBSTRING counts from 1.
    ''' </summary>
    Public Function ValidaPeriodoComercial(ByVal fecha As Date) As Boolean
        Dim VsqlFunc2 As New VSQL
        Dim Reader As SqlClient.SqlDataReader
        Dim sExec As String

        VsqlFunc2.Open(ConexionGL, Nothing)
        VsqlFunc2.ClearParameter()

        sExec = "select * from gen_tabcod " & _
                " where empresa='$EMPRESAFLEX$' and tipo='config.periodo'" & _
                "and codigo='$periodo$' and substring(texto1,2,1)='S' "

        sExec = Replace(sExec, "$EMPRESAFLEX$", EmpresaGL)
        ' The date is reduced to year and month, so the day has no effect on the result.
        sExec = Replace(sExec, "$periodo$", fecha.ToString("yyyyMM"))

        VsqlFunc2.tSql = sExec
        Reader = VsqlFunc2.ExecuteSql()

        If Not Reader.HasRows Then
            Reader.Close()
            Return False
        Else
            Reader.Close()
            Return True
        End If

    End Function


    ''' <summary>
    ''' Takes one source as XML under a DOCUMENTO root and returns that same XML with DOCTOCREADO,
    ''' TIPODOCTORESP, CORRELATIVORESP and NUMERORESP filled in; other elements are returned as
    ''' received. Every element read below except CONSERVAPRECIOPRECEDENTE must be present, because
    ''' InnerText on a missing node raises an exception. Returns Nothing when security or the
    ''' connection fails.
    ''' </summary>
    Public Function GenerarDocumentosIngDocto(ByVal xmlIngDocto As String) As String

        Dim TDoctoOrigen As String = ""
        Dim TDoctoDestino As String = ""
        Dim tsistema As String = ""
        Dim Correlativo As String = ""
        Dim Numero As String = ""
        Dim IDCtaCte As String = ""
        Dim DoctoCreado As String = ""
        Dim TipoDoctoResp As String = ""
        Dim CorrelativoResp As String = ""
        Dim NumeroResp As String = ""
        Dim FechaDSDesde As String
        Dim FechaDS As Boolean

        Dim RefTipoDocto As String
        Dim RefNumero As String
        Dim RefCorrelativo As String
        Dim RefClase As String
        Dim ConservaPrecPrec As String

        Dim VolverPrecCosBas As Boolean = False


        FechaDS = False

        Dim xmlDocumento As New Xml.XmlDocument

        ' With no resolver, loading the XML fetches no external resources.
        xmlDocumento.XmlResolver = Nothing
        xmlDocumento.LoadXml(xmlIngDocto)

        TDoctoOrigen = xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTOORIGEN").InnerText
        TDoctoDestino = xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTODESTINO").InnerText
        tsistema = xmlDocumento.SelectSingleNode("DOCUMENTO/SISTEMA").InnerText
        Correlativo = xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVO").InnerText
        Numero = xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERO").InnerText
        IDCtaCte = xmlDocumento.SelectSingleNode("DOCUMENTO/IDCTACTE").InnerText
        DoctoCreado = xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText
        TipoDoctoResp = xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText
        CorrelativoResp = xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText
        NumeroResp = xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText
        FechaDSDesde = xmlDocumento.SelectSingleNode("DOCUMENTO/FECHADS").InnerText
        ' Only the three spellings shown count as true. For example, "1" or "tRue" leaves FechaDS
        ' False.
        FechaDS = IIf(FechaDSDesde = "TRUE" Or FechaDSDesde = "true" Or FechaDSDesde = "True", True, False)

        'Agregamos los datos asociados a la referencia        
        RefTipoDocto = xmlDocumento.SelectSingleNode("DOCUMENTO/REFTIPODOCTO").InnerText
        RefNumero = xmlDocumento.SelectSingleNode("DOCUMENTO/REFNUMERO").InnerText
        RefCorrelativo = xmlDocumento.SelectSingleNode("DOCUMENTO/REFCORRELATIVO").InnerText
        RefClase = xmlDocumento.SelectSingleNode("DOCUMENTO/REFCLASE").InnerText

        ' Optional element. When it is absent, VolverPrecCosBas stays False. Its value is passed
        ' as the last argument of LeerDocumentosSelecPosteriores.
        If Not IsNothing(xmlDocumento.SelectSingleNode("DOCUMENTO/CONSERVAPRECIOPRECEDENTE")) Then
            ConservaPrecPrec = xmlDocumento.SelectSingleNode("DOCUMENTO/CONSERVAPRECIOPRECEDENTE").InnerText
            VolverPrecCosBas = IIf(ConservaPrecPrec = "TRUE" Or ConservaPrecPrec = "true" Or ConservaPrecPrec = "True", True, False)
        End If


        'Cargamos los parametros del inventario
        Dim ParamInv As New elvavelParamConfigEmpresa
        Dim PAPROX As New ElvavelParametrosERP


        ParamSeguridadERP.ApComponente = "INGDOCTO"
        ParamSeguridadERP.ApVersion = "7.12.0.0"
        ParamSeguridadERP.ApSistema = "COMERCIAL"


        'Parametros de Seguridad

        If ParamSeguridadERP.CargarSeguridad(ParamSeguridadERP) = False Then
            Exit Function
        Else

            UsuarioSeg = ParamSeguridadERP.BdUsuarioSeg
            ConexionGL = ParamSeguridadERP.BdConexionNet

            If IsNothing(ConexionGL) Then Exit Function
            If IIf(IsNothing(ConexionGL.ConnectionString) = True, "", ConexionGL.ConnectionString) = "" Then Exit Function

            'Parametros para Conexiones a BD
            PERMISOSAP = ParamSeguridadERP.PermisosAp
            PARAMETROSAP = PERMISOSAP.Parametros


            EmpresaGL = ParamSeguridadERP.ApEmpresa
            Usuario = ParamSeguridadERP.ApUsuario
            StrConexionReport = ParamSeguridadERP.BdStrConexionODBC


            'Definimos la clase documento 
            DocumentoMG = New elvavelBLPOSCore.elvavelDocumento
            DocumentoMG.Empresa = EmpresaGL
            DocumentoMG.Usuario = Usuario
            DocumentoMG.ConexionGL = ConexionGL
            DocumentoMG.NombreAPP = "Ingreso de movimientos de Venta"


            'Consultamos los permisos del usuario que tienen 
            DocumentoMG.PermisoDSL = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "DSL") = 0, False, True)
            DocumentoMG.PermisoSUPER = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "super") = 0, False, True)
            ' Unlike the batch path, the selected date is always today here, because this entry
            ' takes no date from the caller.
            DocumentoMG.FechaSel = Now.Date

            Dim Direccion As Integer
            Dim PosComa As Integer
            Dim PermDSlDesc As String


            Direccion = InStr(ParamSeguridadERP.ApPermisosParam, "DSL")

            If Direccion <> 0 Then
                PermDSlDesc = Mid(ParamSeguridadERP.ApPermisosParam, Direccion + 3)
                PosComa = InStr(PermDSlDesc, ",")

                If PosComa = 0 Then
                    DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(PermDSlDesc, 1, Len(PermDSlDesc))) = True, Mid(PermDSlDesc, 1, Len(PermDSlDesc)), 0)
                Else
                    DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(PermDSlDesc, 1, PosComa - 1)) = True, Mid(PermDSlDesc, 1, PosComa - 1), 0)
                End If
            End If


            ParamgeneralMG = New elvavelBLPOSCore.ElvavelParamGenerales
            ParamgeneralMG.Empresa = EmpresaGL
            ParamgeneralMG.ConexionGL = ConexionGL

            ParamComercialMG = New elvavelComercial
            ParamComercialMG.Empresa = EmpresaGL
            ParamComercialMG.ConexionGL = ConexionGL

            DBcalcMG = New DBCAlc
            TipoDocumentosMG = New elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDocumentosMG.ConexionGL = ConexionGL
            TipoDocumentosMG.Empresa = EmpresaGL


            'Incializamos las clases externas que necesita el documento, estas son inventario y banco

            DocumentoMG.InicializaClasesExternas()

            ConexionGL = ParamgeneralMG.ConexionGL
            EmpresaGL = ParamgeneralMG.Empresa

            'Inicializamos los parametros y documentos 
            ProductosMG = New elvavelBLPOSCore.elvavelDocumentoD

            DocumentoMG.FCtacte = New elvavelBLPOSCore.ElvavelCtaCte
            DocumentoMG.FCtacte.Empresa = DocumentoMG.Empresa
            DocumentoMG.FCtacte.ConexionGL = DocumentoMG.ConexionGL

            DocumentoMG.IdMovCaja = DocumentoMG.CurCajaPOS.IdMov
            DocumentoMG.EsSap = ParamgeneralMG.ConexionSap
            DocumentoMG.EmpresaSap = ParamgeneralMG.EmpresaSap


            ParamgeneralMG.Empresa = EmpresaGL
            ParamgeneralMG.usuario = Usuario
            ParamgeneralMG.NomSeg = UsuarioSeg
            ParamgeneralMG.InicializacionParametrosComercial()

            DocumentoMG.ParamG = ParamgeneralMG

            DocumentoMG.IniciaLizacionDatos()
            DocumentoMG.ParidadBimoneda = ParamgeneralMG.ParidadBimoneda
            DocumentoMG.ParamComercial.Tabcod = ParamgeneralMG.Tabcod
            TipoDocumentosMG.ParamGeneral = ParamgeneralMG

            TipoDocumentosMG.LeerTipoDoctosSistema(TipoDocumentosMG, Usuario, "(TODOS)")


            Dim SinAuxiliar As Boolean

            SinAuxiliar = False
            DocumentoMG.SysAllowMontosCliente = True


            For Each itemDTipoDoc As elvavelBLPOSCore.ElvavelTipoDocumento In DocumentoMG.DbTipoDocto.DBTipoDoctos
                DocumentoMG.DbTipoDocto = itemDTipoDoc
                If (DocumentoMG.DbTipoDocto.FactorMonto + DocumentoMG.DbTipoDocto.FactorMontoProyectado) > 0 And DocumentoMG.DbTipoDocto.SegEnabled = False Then
                    If DocumentoMG.DbTipoDocto.Cliente = True Then
                        DocumentoMG.SysAllowMontosCliente = False
                    End If
                End If

                If DocumentoMG.DbTipoDocto.IsAuxContab = True Then
                    SinAuxiliar = True
                End If
            Next


            If SinAuxiliar = False Then
                ParamgeneralMG.FechaContab = CDate("01/01/1900")
            End If

            TipoDocumentosMG.DBTipoDoctoActual.Clear()
            TipoDocumentosMG.DBTipoDoctoActual.Add(TipoDocumentosMG.DBTipoDoctos.Item(TDoctoOrigen), TDoctoOrigen)


            'copiamos todos los datos de los tipos de documentos al documento 
            DocumentoMG.DbTipoDocto = TipoDocumentosMG
            ' Unlike the batch path, this reader receives the destination code as well as the
            ' origin code.
            TipoDocumentosMG.LeerTipoDoctosPosteriorIngDocto(TipoDocumentosMG, TDoctoOrigen, TDoctoDestino, Usuario)
            Dim TipoDoctoActMG As elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDoctoActMG = TipoDocumentosMG.DBTipoDoctoActual.Item(TDoctoOrigen)

            Dim TipoDoctoPostMG As elvavelBLPOSCore.ElvavelTipoDocumento
            TipoDoctoPostMG = TipoDocumentosMG.DBTipoDoctosPost.Item(TDoctoDestino)

            ' The same account-type check as the batch path, but with no ProvLp exemption. The
            ' reason is written into the XML instead of a message box.
            If TipoDoctoActMG.TipoCtaCte = "" And TipoDoctoPostMG.TipoCtaCte <> "" Then

                DoctoCreado = "No Creado - Documento de origen (" & TDoctoOrigen & "), no posee configuración de cuenta corriente. Esta configuración es requerida para generar del documento destino (" & TDoctoDestino & ")"
                TipoDoctoResp = "Error"
                NumeroResp = ""
                CorrelativoResp = ""

                ' Every outcome writes these same four elements and returns OuterXml of the loaded
                ' document.
                xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                Return xmlDocumento.OuterXml

            End If

            ' One-row source list in the same ten-column layout the batch path uses for DTError.
            Dim dtKardex As New DataTable
            dtKardex.Columns.Add("TipoDocto")
            dtKardex.Columns.Add("Correlativo")
            dtKardex.Columns.Add("Numero")
            dtKardex.Columns.Add("IDCtaCte")
            dtKardex.Columns.Add("Agrupar")
            dtKardex.Columns.Add("DoctoCreado")
            dtKardex.Columns.Add("TipoDoctoDestino")
            dtKardex.Columns.Add("NumeroDestino")
            dtKardex.Columns.Add("FechaDestino")
            dtKardex.Columns.Add("CorrelativoDestino")


            ' A new verification object. Only its pVerifOK decides whether the source is still
            ' pending.
            Doctos = New elvavelComercial
            Doctos.ConexionGL = ConexionGL
            Doctos.Empresa = EmpresaGL

            'Agregamos en formato ingreso de movimiento de venta 

            'Generamos el data table con todos los documentos 
            Doctos.DtGrDoctos = New DataTable


            Doctos.DSimple = TipoDocumentosMG.DBTipoDoctoActual(1).detallesimple

            Doctos.EsSap = False

            Doctos.VerificarDoctoPendiente(Usuario, Doctos, TDoctoOrigen, Correlativo)

            If Doctos.pVerifOK = False Then
                DoctoCreado = "No Creado - Documento No Pendiente"
                TipoDoctoResp = "Error"
                NumeroResp = ""
                CorrelativoResp = ""

                xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                Return xmlDocumento.OuterXml

            End If

            ' Values are in the table's column order, since Rows.Add maps an array by position.
            ' Agrupar is "N" and the result columns start empty.
            Dim dr(9) As String
            dr(0) = TDoctoOrigen
            dr(1) = Correlativo
            dr(2) = Numero
            dr(3) = IDCtaCte
            dr(4) = "N"
            dr(5) = ""
            dr(6) = ""
            dr(7) = ""
            dr(8) = ""
            dr(9) = ""

            'Generamos el detalle con todos los correlativos de los pedidos a procesar en grid
            DBcalcMG = New DBCAlc
            TipoDocumentosMG.ParamGeneral = New elvavelBLPOSCore.ElvavelParamGenerales
            TipoDocumentosMG.ParamGeneral = ParamgeneralMG

            DocumentoMG.Numero = ""
            DocumentoMG.DbTipoDocto = TipoDocumentosMG
            DocumentoMG.ParamG = ParamgeneralMG
            DocumentoMG.TipoDocto = TDoctoDestino
            ' The document date is always today, so the period check below tests the current
            ' month.
            DocumentoMG.Fecha = Now.Date
            DocumentoMG.FechaDS = FechaDS

            ' The account from IDCTACTE is applied before DBRead for customer and provider
            ' destination types alike. Any other type has the account cleared.
            If DocumentoMG.CurTipoDocto.TipoCtaCte = "CLIENTE" Then
                DocumentoMG.Cliente = IDCtaCte
                DocumentoMG.Proveedor = ""
                DocumentoMG.IdCtacte = IDCtaCte
                If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                    DocumentoMG.ctacte = IDCtaCte
                End If
            ElseIf DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                DocumentoMG.Proveedor = IDCtaCte
                DocumentoMG.Cliente = ""
                If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                    DocumentoMG.ctacte = IDCtaCte
                End If
                DocumentoMG.IdCtacte = IDCtaCte
            Else
                DocumentoMG.Proveedor = ""
                DocumentoMG.Cliente = ""
                DocumentoMG.TipoCtaCte = ""
            End If

            dtKardex.Rows.Add(dr)

            ' Every call gets a new DBCAlc, attached just before DBRead.
            DocumentoMG.calc = DBcalcMG
            Dim EsOrigen As Boolean = False

            If DocumentoMG.DBRead(True) Then
                'Cargamos el datatable con los datos elaborados en el otro dt
                'Agregamos los documentos destino

                If DocumentoMG.LeerDocumentosSelecPosteriores(DocumentoMG, dtKardex, False, True, VolverPrecCosBas) <> "1" Then
                    EsOrigen = True
                End If

                If EsOrigen = False Then

                    If DocumentoMG.CurTipoDocto.TipoCtaCte = "CLIENTE" Then
                        DocumentoMG.Cliente = IDCtaCte
                        DocumentoMG.Proveedor = ""

                        DocumentoMG.IdCtacte = IDCtaCte
                        If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                            DocumentoMG.ctacte = IDCtaCte
                        End If
                    ElseIf DocumentoMG.CurTipoDocto.TipoCtaCte = "PROVEEDOR" Then
                        DocumentoMG.Proveedor = IDCtaCte
                        DocumentoMG.Cliente = ""

                        DocumentoMG.IdCtacte = IDCtaCte
                        If (DocumentoMG.CurTipoDocto.DoctoPropio = False) And (DocumentoMG.TipoDocto = "") = False Then
                            DocumentoMG.ctacte = IDCtaCte
                        End If
                    Else
                        DocumentoMG.Proveedor = ""
                        DocumentoMG.Cliente = ""
                        DocumentoMG.TipoCtaCte = ""
                    End If

                    ' The reference is applied only when the destination type's Referencia equals
                    ' REFCLASE. CDbl raises an exception when REFCORRELATIVO is empty or not a
                    ' number.
                    If DocumentoMG.CurTipoDocto.Referencia = RefClase Then
                        DocumentoMG.RefTipoDocto = RefTipoDocto
                        DocumentoMG.RefCorrelativo = CDbl(RefCorrelativo)
                        DocumentoMG.RefNumero = RefNumero
                    End If

                    'Verificar que la fecha indicada corresponda a algun período abierto en el
                    'comercial.
                    If ValidaPeriodoComercial(DocumentoMG.Fecha) = False Then

                        DoctoCreado = "No Creado - Fecha asignada no corresponde a un período abierto en comercial."
                        TipoDoctoResp = "Error"
                        NumeroResp = ""
                        CorrelativoResp = ""

                        xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                        xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                        Return xmlDocumento.OuterXml

                    End If

                    ' Cleared before the save so a failure reply carries only the save's message.
                    DocumentoMG.MsgErrorInt = ""

                    'Agregamos a la tabla de Respuesta
                    If GuardarDocumento() Then

                        ' On success the response carries the new document's type, number and
                        ' correlativo. No date is written to the XML.
                        DoctoCreado = "Creado Correctamente"
                        TipoDoctoResp = DocumentoMG.TipoDocto
                        NumeroResp = DocumentoMG.Numero
                        CorrelativoResp = DocumentoMG.Correlativo

                        xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                        xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                        Return xmlDocumento.OuterXml
                    Else
                        DoctoCreado = "No Creado - " & DocumentoMG.MsgErrorInt
                        TipoDoctoResp = "Error"
                        NumeroResp = ""
                        CorrelativoResp = ""

                        xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                        xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                        xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                        Return xmlDocumento.OuterXml
                    End If

                Else
                    ' A reply of "0" or "2" from LeerDocumentosSelecPosteriores is reported without a
                    ' further reason.
                    DoctoCreado = "No Creado  "
                    TipoDoctoResp = "Error"
                    NumeroResp = ""
                    CorrelativoResp = ""

                    xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                    xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                    xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                    xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                    Return xmlDocumento.OuterXml

                End If

            Else
                ' DBRead failed. The reply carries the message DBRead left in MsgErrorInt.
                DoctoCreado = "No Creado - " & DocumentoMG.MsgErrorInt
                TipoDoctoResp = "Error"
                NumeroResp = ""
                CorrelativoResp = ""

                xmlDocumento.SelectSingleNode("DOCUMENTO/DOCTOCREADO").InnerText = DoctoCreado
                xmlDocumento.SelectSingleNode("DOCUMENTO/TIPODOCTORESP").InnerText = TipoDoctoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/CORRELATIVORESP").InnerText = CorrelativoResp
                xmlDocumento.SelectSingleNode("DOCUMENTO/NUMERORESP").InnerText = NumeroResp

                Return xmlDocumento.OuterXml

            End If

        End If

    End Function

    ''' <summary>
    ''' Shows the result table in a modal FrmResultado, passing RutaComunes along.
    ''' </summary>
    Private Sub GenerarVentanaRespuesta(ByVal DTGrid As DataTable)
        Dim f As New FrmResultado

        f.RutaComunes = RutaComunes
        f.DTResul = DTGrid

        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Looks up Numero and IdCtaCte of one document by type and correlativo for the current
    ''' company, using ConexionGL. When GetDataSet returns Nothing, both ByRef arguments keep the
    ''' values the caller passed in. Any exception, including a missing row, sets both to "".
    ''' </summary>
    Public Sub BuscaDatosGenDoctoPanel(ByVal TipoDocto As String, ByVal Correlativo As String, ByRef Numero As String, ByRef CtaCte As String)

        Dim VsqlFunc As New VSQL
        Dim DtsFunc As DataSet


        Try

            VsqlFunc.Open(ConexionGL, Nothing)
            VsqlFunc.ClearParameter()

            Dim sExec As String = "Select Numero, IdCtaCte "
            sExec += "From Documento "
            sExec += "Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And Correlativo = '$CORRELATIVO$' "
            sExec = sExec.Replace("$EMPRESA$", EmpresaGL)
            ' Single quotes are doubled in the caller's values before they are pasted into the
            ' query. EmpresaGL is pasted as is.
            sExec = sExec.Replace("$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
            sExec = sExec.Replace("$CORRELATIVO$", Replace(Correlativo, "'", "''"))

            VsqlFunc.tSql = sExec

            DtsFunc = VsqlFunc.GetDataSet()

            If Not IsNothing(DtsFunc) Then
                ' With no matching row, Rows(0) throws. The Catch then clears Numero and CtaCte
                ' and closes the VSQL access, as it does for any other exception.
                Numero = DtsFunc.Tables(0).Rows(0).Item("Numero").ToString
                CtaCte = DtsFunc.Tables(0).Rows(0).Item("IdCtaCte").ToString
            End If

            VsqlFunc.ClearParameter()
            VsqlFunc.Close()

        Catch ex As Exception
            Numero = ""
            CtaCte = ""
            ' Closing is attempted again with its own exception ignored, so the method itself
            ' never throws.
            Try
                VsqlFunc.Close()
            Catch
            End Try
        End Try

    End Sub

End Class
