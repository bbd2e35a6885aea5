Imports welreLix
Imports welreLix.valsaVik.valsaVik
Imports System.Text

#Region "flGenSP"
''' <summary>
''' Keeps an export schema and turns it into text. Init builds a fixed catalogue of eight tables in
''' the schema manager. Prepare reads area mappings from the repository into source and destination
''' tables with SQL templates. GetStrStoreProcedure turns those into the procedure text, and
''' ExecuteCreaSP runs it. CargarTabla and GrabarTabla move whole tables between the database and
''' DataSet XML files. Every public method except Prepare and Validar resets _ErrorFound and _Status
''' first, and reports failures through them.
''' </summary>
Public Class flGenSP

#Region "Atributos Privados"
    Private _Empresa As String = ""
    Private _Usuario As String = ""
    ''' <summary>
    ''' Default procedure name. The SP text uses it when GetStrStoreProcedure gets an empty name,
    ''' and ExecuteSP and ExecuteDromSP always use it.
    ''' </summary>
    Private _NombreSP As String = "ATExportaDatos"
    ''' <summary>
    ''' Document type resolved by the most recent Prepare call, either passed in or looked up for
    ''' the area.
    ''' </summary>
    Private _TipoDocto As String = ""
    ''' <summary>
    ''' Shared state between the steps: Init fills its catalogue tables, Prepare fills its source
    ''' and destination tables, and GetStrStoreProcedure reads both.
    ''' </summary>
    Private _oSchemaMan As New cSchemaManager
    ''' <summary>
    ''' Supplies area mappings, document type conditions, area predicates and destination field
    ''' definitions. SetConfig configures it.
    ''' </summary>
    Private _oATRepositorio As New cATRepositorioDb
    ''' <summary>
    ''' Text of the last procedure built by GetStrStoreProcedure. While it is empty, ExecuteDromSP
    ''' and ExecuteCreaSP do nothing.
    ''' </summary>
    Private _sLastSP As String = ""
    Private bExportaAscii As Boolean = False
    Private sSeparadorAscii As String = "|"
    Private sRutaSalidaAscii As String = ""
    Private bEsProcesoPDB As Boolean = False
    Private sRUC As String = ""
    ''' <summary>
    ''' Period year and month. Both stay 0 unless SetConfig sets them, and GetStringPeriodo is their
    ''' only reader here.
    ''' </summary>
    Private nAgnoPeriodo As Integer
    Private nMesPeriodo As Integer
#End Region

#Region "Properties"
    ''' <summary>
    ''' SetConfig also assigns this flag, overwriting any value set through the property earlier.
    ''' </summary>
    Public Property ExportaAscii() As Boolean
        Get
            Return bExportaAscii
        End Get
        Set(Value As Boolean)
            Me.bExportaAscii = Value
        End Set
    End Property

    Public ReadOnly Property RutaSalidaAscii() As String
        Get
            Return Me.sRutaSalidaAscii
        End Get
    End Property
    ''' <summary>
    ''' When True, Validar checks the RUC; otherwise Validar accepts any RUC.
    ''' </summary>
    Public ReadOnly Property EsProcesoPDB() As Boolean
        Get
            Return bEsProcesoPDB
        End Get
    End Property

    ''' <summary>
    ''' Checked by Validar only when EsProcesoPDB is True.
    ''' </summary>
    Public Property RUC() As String
        Get
            Return sRUC
        End Get
        Set(Value As String)
            sRUC = Value
        End Set
    End Property

    Public ReadOnly Property AgnoPeriodo() As Integer
        Get
            Return nAgnoPeriodo
        End Get
    End Property
    Public ReadOnly Property MesPeriodo() As Integer
        Get
            Return nMesPeriodo
        End Get
    End Property

    Public ReadOnly Property NombreSP() As String
        Get
            Return _NombreSP
        End Get
    End Property

#End Region

#Region "Internos"
    ''' <summary>
    ''' Single data access object for this instance. GrabarTabla, ExecuteCreaSP, ExecuteSP and
    ''' ExecuteDromSP run through it, and CargarTabla copies its connection string.
    ''' </summary>
    Private _oDAL As New elvavelDAL.DataAccess
    ''' <summary>
    ''' Transaction opened by CargarTabla. DeleteDataTbl and WriteDataRow run their commands on its
    ''' connection, so they only work while CargarTabla holds it open.
    ''' </summary>
    Private _oTrans As SqlClient.SqlTransaction
    Private _oConfig As ElvavelConfig.Settings
    ''' <summary>
    ''' Schema prefix shared by all instances. When it is non-empty every table and procedure name
    ''' gets "raltaren." in front; when empty, names stay unqualified.
    ''' </summary>
    Private Shared _UsrEsquema As String = "raltaren"

    Friend Shared ReadOnly Property UsrEsquema() As String
        Get
            Return _UsrEsquema
        End Get
    End Property

    ''' <summary>
    ''' Hands out the same DAL instance rather than a new one, so callers share its configured
    ''' connection string.
    ''' </summary>
    Friend Function GetDal() As elvavelDAL.DataAccess
        Return Me._oDAL
    End Function
#End Region

#Region "Configuración"
    ''' <summary>
    ''' Must run before any database work. The DAL takes its settings first, and sCnn is used only
    ''' if those settings leave its connection string blank. Every optional argument is written to
    ''' its field, so a second call with defaults resets the ASCII, PDB and period values.
    ''' </summary>
    Public Sub SetConfig(ByVal oConf As ElvavelConfig.Settings, Optional ByVal sEmpresa As String = "", Optional ByVal sUsuario As String = "", Optional ByVal sCnn As String = "", Optional ByVal blnExportaAscii As Boolean = False, Optional strRutaSalidaAscii As String = "", Optional blnEsProcesoPDB As Boolean = False, Optional iAgnoPeriodo As Int32 = 0, Optional iMesPeriodo As Int32 = 0)
        Me._oConfig = oConf
        Me._Empresa = sEmpresa
        Me._Usuario = sUsuario

        Me._oDAL.SetConfig(Me._oConfig)
        ' A settings connection string that is only spaces counts as blank, so sCnn replaces it.
        If Me._oDAL.ConnectionString.Trim.Length = 0 Then
            Me._oDAL.ConnectionString = sCnn
        End If

        ' The repository receives sCnn exactly as passed, not the string the DAL resolved, so the
        ' two may connect differently.
        Me._oATRepositorio.SetConfig(Me._oConfig, Me._Empresa, Me._Usuario, sCnn, "")

        Me.bExportaAscii = blnExportaAscii
        Me.sRutaSalidaAscii = strRutaSalidaAscii

        Me.bEsProcesoPDB = blnEsProcesoPDB

        nAgnoPeriodo = iAgnoPeriodo
        nMesPeriodo = iMesPeriodo
    End Sub

    ''' <summary>
    ''' Year followed by the month padded to two digits. For example, year 12 and month 7 give
    ''' "1207", and the defaults 0 and 0 give "000".
    ''' </summary>
    Public Function GetStringPeriodo() As String
        Dim sPeriodo As String = ""

        sPeriodo = CStr(nAgnoPeriodo) & Format(nMesPeriodo, "00")

        Return sPeriodo
    End Function

    ''' <summary>
    ''' The flag is stored as the text CStr produces ("True" or "False"), and the ErrorFound
    ''' property converts it back to Boolean when read.
    ''' </summary>
    Private _ErrorFound As String = CStr(False)
    Private _Status As String = ""
    Public ReadOnly Property ErrorFound() As Boolean
        Get
            ' Implicit conversion from "True" or "False" back to Boolean.
            Return _ErrorFound
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Return _Status
        End Get
    End Property

#End Region

#Region "Respositorio"
    ''' <summary>
    ''' Returns the same repository instance SetConfig configured, not a copy.
    ''' </summary>
    Public Function GetPrepositorioDb() As cATRepositorioDb
        Return Me._oATRepositorio
    End Function

#End Region

#Region "Schema"
    ''' <summary>
    ''' Returns the live catalogue, so changes made by a caller reach the templates Prepare builds.
    ''' </summary>
    Public Function CollTablas() As Collection
        Return Me._oSchemaMan.CollTablas
    End Function

    ''' <summary>
    ''' Rebuilds the catalogue that cSqlTemplate uses in Prepare, so Init must run before Prepare.
    ''' Each table is added to CollTablas before any table that names it as a parent, because
    ''' parents are looked up by key. Always returns True; callers learn of failure only through
    ''' ErrorFound and Status.
    ''' </summary>
    Public Function Init(ByVal sFileName As String) As Boolean
        Dim bOk As Boolean = True

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try
            ' Runs before any Add so that a repeated Init starts from the manager's cleared state
            ' instead of adding keys again.
            Me._oSchemaMan.ClearCollections()
            'Definir Manualmente el Schema a Exportar

            '1. Empresa
            Dim oTabEmpresa As New cTable
            With oTabEmpresa
                .SetProps("Empresa", "e", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
            End With

            ' Later parent lookups use literal keys such as "Empresa" and "TipoDocumento", so
            ' Nombre must yield exactly those names. Renaming a table in SetProps means updating
            ' those lookups too.
            Me._oSchemaMan.CollTablas.Add(oTabEmpresa, oTabEmpresa.Nombre)

            '2. CtaCte
            Dim oTabCuentaCte As New cTable
            With oTabCuentaCte
                .SetProps("CtaCte", "cc", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("CtaCte", False, "", True, "varchar(20)", "", False, False, 0, "", 0)
            End With

            Me._oSchemaMan.CollTablas.Add(oTabCuentaCte, oTabCuentaCte.Nombre)
            Dim oRel As cTable
            ' Looking up a missing key in a VB Collection throws, which ends Init in the Catch
            ' block with the tables added so far left in place.
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabCuentaCte.AddTablaPadre(oRel)

            '3. TipoDocumento
            Dim oTabTipoDocto As New cTable
            With oTabTipoDocto
                .SetProps("TipoDocumento", "t", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("TipoDocto", False, "", True, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Clase", False, "", False, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Sistema", False, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("FactorMonto", False, "", False, "int", "", False, False, 0, "", 0)
                .AddCampo("FactorInventario", False, "", False, "int", "", False, False, 0, "", 0)
                .AddCampo("Vigencia", False, "", False, "varchar(1)", "", False, False, 0, "", 0)
            End With

            Dim oCampo As cCampo
            Dim oTipoDocumentoSistema As cCampo
            ' GetCampo returns the field through its second argument. Clase and Sistema are then
            ' flagged as additional on TipoDocumento.
            oTabTipoDocto.GetCampo("Clase", oCampo, False, "")
            oCampo.SetEsAdicional(True)

            oTabTipoDocto.GetCampo("Sistema", oTipoDocumentoSistema, False, "")
            oTipoDocumentoSistema.SetEsAdicional(True)

            Me._oSchemaMan.CollTablas.Add(oTabTipoDocto, oTabTipoDocto.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabTipoDocto.AddTablaPadre(oRel)

            '4. Documento
            Dim oTabDocumento As New cTable
            With oTabDocumento
                .SetProps("Documento", "d", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("CtaCte", False, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("TipoDocto", True, "", False, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Correlativo", True, "", True, "numeric(9, 0)", "", False, False, 0, "", 0)
                .AddCampo("RefCorrelativo", False, "", False, "numeric(9, 0)", "Correlativo", False, False, 0, "", 0)
                .AddCampo("Vigencia", False, "", False, "varchar(1)", "", False, False, 0, "", 0)
            End With
            'Agregar el campo como adicional luego de fijar su vigencia en el cTable, 
            'de esta forma no sera considerado en la generacion de sql templates.
            Dim oCampoCtaCte As cCampo
            oTabDocumento.GetCampo("CtaCte", oCampoCtaCte, False, "")
            oCampoCtaCte.SetEsAdicional(True)

            ' These four fields use the same names as TipoDocumento columns. Unlike every earlier
            ' field, they are added with the seventh and eighth arguments True, and only after
            ' CtaCte has been flagged.
            oTabDocumento.AddCampo("Clase", False, "", False, "varchar(40)", "", True, True, 0, "", 0)
            oTabDocumento.AddCampo("Sistema", False, "", False, "varchar(20)", "", True, True, 0, "", 0)
            oTabDocumento.AddCampo("FactorMonto", False, "", False, "int", "", True, True, 0, "", 0)
            oTabDocumento.AddCampo("FactorInventario", False, "", False, "int", "", True, True, 0, "", 0)

            Me._oSchemaMan.CollTablas.Add(oTabDocumento, oTabDocumento.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            ' Documento gets three parents, in the order Empresa, TipoDocumento, CtaCte, and all
            ' three must already be in CollTablas.
            oTabDocumento.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("TipoDocumento")
            oTabDocumento.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("CtaCte")
            oTabDocumento.AddTablaPadre(oRel)


            '5. Documento Distribucion Con Detalle.
            Dim oTabDocumentoD As New cTable
            With oTabDocumentoD
                ' Documentod, Documentop and Documentov share one layout. Linea passes "Integer"
                ' as its third argument and an empty SQL type, and each table needs Documento
                ' already added because it looks it up as a parent.
                .SetProps("Documentod", "dd", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("TipoDocto", True, "", False, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Correlativo", True, "", False, "numeric(9, 0)", "", False, False, 0, "", 0)
                .AddCampo("Linea", True, "Integer", True, "", "", False, False, 0, "", 0)
            End With
            Me._oSchemaMan.CollTablas.Add(oTabDocumentoD, oTabDocumentoD.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabDocumentoD.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("Documento")
            oTabDocumentoD.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("TipoDocumento")
            oTabDocumentoD.AddTablaPadre(oRel)

            '6. Documento Nomina de Personal.
            Dim oTabDocumentoP As New cTable
            With oTabDocumentoP
                .SetProps("Documentop", "p", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("TipoDocto", True, "", False, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Correlativo", True, "", False, "numeric(9, 0)", "", False, False, 0, "", 0)
                .AddCampo("Linea", True, "Integer", True, "", "", False, False, 0, "", 0)
            End With
            Me._oSchemaMan.CollTablas.Add(oTabDocumentoP, oTabDocumentoP.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabDocumentoP.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("Documento")
            oTabDocumentoP.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("TipoDocumento")
            oTabDocumentoP.AddTablaPadre(oRel)

            '7. Documento Vencimientos para Medio Relacionados.
            Dim oTabDocumentoV As New cTable
            With oTabDocumentoV
                .SetProps("Documentov", "v", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("TipoDocto", True, "", False, "varchar(40)", "", False, False, 0, "", 0)
                .AddCampo("Correlativo", True, "", False, "numeric(9, 0)", "", False, False, 0, "", 0)
                .AddCampo("Linea", True, "Integer", True, "", "", False, False, 0, "", 0)
            End With
            Me._oSchemaMan.CollTablas.Add(oTabDocumentoV, oTabDocumentoV.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabDocumentoV.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("Documento")
            oTabDocumentoV.AddTablaPadre(oRel)
            oRel = Me._oSchemaMan.CollTablas("TipoDocumento")
            oTabDocumentoV.AddTablaPadre(oRel)

            '8. Gen_TabCod
            Dim oTabGenTabCod As New cTable
            With oTabGenTabCod
                ' Gen_TabCod has Empresa as its only parent, and both Tipo and Codigo are part of
                ' its key arguments.
                .SetProps("Gen_TabCod", "gt", "", "", "", "")
                .SetParent(Me)
                .AddCampo("Empresa", True, "", False, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("Tipo", True, "", True, "varchar(20)", "", False, False, 0, "", 0)
                .AddCampo("Codigo", True, "", True, "varchar(20)", "", False, False, 0, "", 0)
            End With
            Me._oSchemaMan.CollTablas.Add(oTabGenTabCod, oTabGenTabCod.Nombre)
            oRel = Me._oSchemaMan.CollTablas("Empresa")
            oTabGenTabCod.AddTablaPadre(oRel)

        Catch ex As Exception
            Me._ErrorFound = CStr(True)
            Me._Status = "Ha ocurrido un error al inicializar flGenSP: " & ex.ToString
        End Try
        ' Still True even when the Catch block ran.
        Return bOk
    End Function

    ''' <summary>
    ''' Replaces the whole contents of sTbl with the first table of an XML file, inside one
    ''' transaction on a connection of its own. Each row's Empresa column is overwritten with
    ''' strEmpresa, so a file exported for one company loads under another. Returns False, with
    ''' ErrorFound set, if reading, deleting or any insert fails.
    ''' </summary>
    Public Function CargarTabla(ByVal sTbl As String, ByVal sArchivo As String, ByVal strEmpresa As String) As Boolean
        Dim dstData As New DataSet
        Dim bOk As Boolean = True
        Dim sColNames As String
        Dim nRegs As Integer
        Dim oDr As DataRow
        Dim oCnn As New SqlClient.SqlConnection

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try
            ' The file must yield at least one DataTable; otherwise Tables(0) throws and the Catch
            ' block reports it. Any tables after the first are ignored.
            dstData.ReadXml(sArchivo)
            nRegs = 0

            'Borrar la Tabla y grabar sus filas en una transacción: si una fila falla, la tabla queda como estaba.
            oCnn.ConnectionString = Me._oDAL.ConnectionString
            oCnn.Open()
            ' Held in a field rather than a local because DeleteDataTbl and WriteDataRow read it
            ' to attach their commands.
            Me._oTrans = oCnn.BeginTransaction()
            bOk = DeleteDataTbl(sTbl)

            If Not bOk Then
                Throw New Exception("No pudieron eliminarse los registros de '" & sTbl & "'")
            End If

            ' Built once from the column order of the first table. GetValues walks the same order,
            ' so each value lines up with its column name.
            sColNames = GetColNames(dstData.Tables(0))

            For Each oDr In dstData.Tables(0).Rows
                nRegs = nRegs + 1

                ' The check is a substring search on the joined, bracketed column list.
                If sColNames.IndexOf("Empresa") >= 0 Then
                    oDr("Empresa") = strEmpresa
                End If

                ' On failure WriteDataRow has already put the exception text in _Status. The Catch
                ' block below then puts the table message first and appends that earlier text
                ' after it.
                bOk = WriteDataRow(sTbl, oDr, sColNames)
                If Not bOk Then
                    Throw New Exception("No pudo grabarse la fila " & nRegs)
                End If
            Next
            ' Commits only after every row has been inserted. On any exception this is skipped,
            ' and closing the connection afterwards leaves the table as it was.
            Me._oTrans.Commit()

        Catch ex As Exception
            Me._ErrorFound = CStr(True)
            bOk = False
            Me._Status = "Ha ocurrido un error al intentar grabar la tabla '" & sTbl & "' : " & vbCrLf _
                         & ex.ToString & vbCrLf & Me._Status

        End Try
        'Cerrar la conexión deshace lo que no se confirmó.
        oCnn.Close()

        Return bOk

    End Function

    ''' <summary>
    ''' Writes every row of sTbl, qualified with the schema, to an XML file with DataSet.WriteXml.
    ''' CargarTabla reads files in this format back in. Because sTbl is reassigned, an error message
    ''' shows the qualified name, for example "raltaren.Documento".
    ''' </summary>
    Public Function GrabarTabla(ByVal sTbl As String, ByVal sArchivo As String, ByVal strEmpresa As String) As Boolean

        Dim bOk As Boolean = True
        Dim sSql As String
        Dim dtsResult As DataSet

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try
            sTbl = IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & sTbl
            sSql = "Select * from " & sTbl

            dtsResult = Me._oDAL.ExecDataSet(sSql, CommandType.Text)

            ' Without a mode argument WriteXml writes data only, with no schema. ReadXml in
            ' CargarTabla therefore infers the columns from the elements, and a column that is
            ' null in every row leaves no element to infer from.
            dtsResult.WriteXml(sArchivo)

        Catch ex As Exception
            Me._ErrorFound = CStr(True)
            bOk = False
            Me._Status = "Ha ocurrido un error al intentar grabar la tabla '" & sTbl & "' : " & vbCrLf _
                         & ex.ToString & vbCrLf & Me._Status

        End Try

        Return bOk

    End Function
    ''' <summary>
    ''' Builds one INSERT from the row's values and runs it on CargarTabla's open transaction.
    ''' Returns False instead of throwing, so CargarTabla decides whether to abort.
    ''' </summary>
    Private Function WriteDataRow(ByVal sTbl As String, _
                                    ByVal oDr As DataRow, _
                                    ByVal sColNames As String) As Boolean
        Dim bOk As Boolean = True
        Dim sSql As StringBuilder

        Try
            sSql = New StringBuilder

            sTbl = IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & sTbl

            sSql.Append("Delete from " & sTbl)

            With sSql
                .Length = 0
                ' Column list comes from GetColNames and the values from GetValues, giving text
                ' shaped like "Insert Into raltaren.T([A], [B])Values (...)".
                .Append("Insert Into " & sTbl & "(" & sColNames & ")")
                .Append("Values (")
                .Append(Me.GetValues(oDr))
                .Append(")")
            End With

            ' The transaction must be passed explicitly. ADO.NET rejects a command on a connection
            ' with a pending local transaction if the command is not enlisted in it.
            Call New SqlClient.SqlCommand(sSql.ToString, Me._oTrans.Connection, Me._oTrans).ExecuteNonQuery()

        Catch ex As Exception
            Me._ErrorFound = CStr(True)
            bOk = False
            Me._Status = ex.ToString

        End Try

        Return bOk

    End Function
    ''' <summary>
    ''' Empties the whole table inside CargarTabla's transaction, so a later insert failure rolls
    ''' the deleted rows back.
    ''' </summary>
    Private Function DeleteDataTbl(ByVal sTbl As String) As Boolean
        Dim bOk As Boolean = True
        Dim sSql As StringBuilder

        Try
            sSql = New StringBuilder

            sTbl = IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & sTbl

            sSql.Append("Delete from " & sTbl)

            Call New SqlClient.SqlCommand(sSql.ToString, Me._oTrans.Connection, Me._oTrans).ExecuteNonQuery()

        Catch ex As Exception
            Me._ErrorFound = CStr(True)
            bOk = False
            Me._Status = ex.ToString

        End Try

        Return bOk

    End Function


    ''' <summary>
    ''' Wraps each column name in brackets and doubles any closing bracket, so a column "a]b"
    ''' becomes "[a]]b]". Names are joined with ", ", and a table with no columns gives "".
    ''' </summary>
    Private Function GetColNames(ByVal oDt As DataTable) As String
        Dim sSql As New StringBuilder
        Dim nI As Integer
        Dim oDc As DataColumn

        For nI = 0 To oDt.Columns.Count - 1
            oDc = oDt.Columns(nI)
            sSql.Append(IIf(sSql.Length > 0, ", ", "") & "[" & oDc.ColumnName.Replace("]", "]]") & "]")
        Next

        Return sSql.ToString
    End Function
    ''' <summary>
    ''' Walks the columns by position in the same order as GetColNames. Each value passes through
    ''' GetDbVal and then GetQVal before being joined with ", ".
    ''' </summary>
    Private Function GetValues(ByVal oDr As DataRow) As String
        Dim sSql As New StringBuilder
        Dim nI As Integer
        Dim oDc As DataColumn
        Dim sVal As String

        For nI = 0 To oDr.Table.Columns.Count - 1
            oDc = oDr.Table.Columns(nI)
            sVal = GetDbVal(oDr(nI), "")
            sVal = GetQVal(sVal, "")
            sSql.Append(IIf(sSql.Length > 0, ", ", "") & sVal)
        Next

        Return sSql.ToString
    End Function

    ''' <summary>
    ''' Only for PDB processes, and stops at the first failing check: empty, then numeric, then
    ''' length 11. For example, "1234567890" fails on length. Only _Status is reset here, so
    ''' ErrorFound keeps whatever an earlier call left.
    ''' </summary>
    Public Function Validar() As Boolean
        Dim bOk As Boolean = True

        Me._Status = ""
        If Me.bEsProcesoPDB Then
            If Me.sRUC.Trim.Length = 0 Then
                Me._Status = "Se debe especificar RUC"
                bOk = False
            ElseIf Not IsNumeric(Me.sRUC) Then
                Me._Status = "El RUC debe ser numérico"
                bOk = False
            ElseIf Me.sRUC.Length <> 11 Then
                Me._Status = "El largo del RUC debe ser 11"
                bOk = False
            End If
        End If

        Return bOk
    End Function
    ''' <summary>
    ''' Delegates to the repository, which fills colAreas through the ByRef argument.
    ''' </summary>
    Function GetCollAreasDisponibles(ByRef colAreas As ArrayList, ByVal sEmpresa As String) As Boolean

        Dim bAreas As Boolean = _oATRepositorio.GetCollAreasDisponibles(colAreas, sEmpresa)

        Return bAreas

    End Function

    ''' <summary>
    ''' Needs Init first, because the templates read CollTablas. One repository query lists the
    ''' mapped destination tables for the area and document type, ordered by Area and Tabla_destino.
    ''' A second query per destination lists its field mappings, each registering its source table
    ''' and adding a prepared cCampo to the destination's template. Neither _ErrorFound nor _Status
    ''' is reset at the start.
    ''' </summary>
    Public Function Prepare(Optional ByVal sArea As String = "", Optional ByVal sTipoDocto As String = "", Optional ByVal sEmpresa As String = "") As Boolean
        Dim dstDatos As DataSet
        Dim nRegs As Integer
        Dim bOk As Boolean = True
        Dim sArea_cur As String
        Dim nRow As Integer
        Dim dstDc As DataSet
        Dim sSql As New StringBuilder
        Dim sCampoDestino As String
        Dim sTablaDestino As String
        Dim sTablaFuente As String
        Dim sDatoSql As String
        Dim sDefCampoDestino As String = ""
        Dim nRowDc As Integer
        Dim nRegsDc As Integer
        Dim oCSql As cSqlTemplate
        Dim oCampo As cCampo
        Dim oTablaDestino As cTable
        Dim oTablaFuente As cTable
        Dim colTbls As Collection = Nothing

        Try

            'Obtener el tipo de documento del área si no se indicó
            If sTipoDocto.Trim.Length = 0 Then
                ' A blank or whitespace-only document type is replaced by the one the repository
                ' gives for the area.
                sTipoDocto = _oATRepositorio.GetTipoDocto(sArea)
            End If
            Me._TipoDocto = sTipoDocto

            '' Obtengo los Mapas segun filtro (Area y TipoDocto).
            dstDatos = _oATRepositorio.GetDCDataMap(sArea, "", sTipoDocto, sEmpresa, "", "Area,Tabla_destino", False)
            ' Exit Function returns the Boolean default False without touching _ErrorFound or
            ' _Status.
            If dstDatos Is Nothing Then Exit Function

            sDefCampoDestino = ""
            ' Holds the last row index, so an empty result gives -1, the loop does not run and
            ' Prepare returns True with no destinations.
            nRegs = dstDatos.Tables(0).Rows.Count - 1
            Me._oSchemaMan.ClearTablasDestino()
            Dim sAreaActual As String = ""

            'Creo las Tablas destino para el SP.
            colTbls = Nothing
            For nRow = 0 To nRegs
                sTablaDestino = CStr(dstDatos.Tables(0).Rows(nRow).Item("Tabla_destino"))
                sAreaActual = CStr(dstDatos.Tables(0).Rows(nRow).Item("Area"))

                ' At this point sCampoDestino holds the destination's correlativo column. The
                ' inner loop then reuses the variable for each mapped field.
                sCampoDestino = Me._oATRepositorio.GetNombreCorrelativoDestino(sTablaDestino)
                oTablaDestino = Me._oSchemaMan.AddTablaDestino(sTablaDestino, sCampoDestino, sAreaActual)

                '' Obtengo el detalle de Mapas por cada Área.
                dstDc = _oATRepositorio.GetDCDataMap(sAreaActual, sTablaDestino, sTipoDocto, sEmpresa, "", "", False)
                If Not dstDc Is Nothing Then
                    'Genero el Template del Sql.
                    oCSql = New cSqlTemplate
                    With oCSql
                        ' The catalogue is handed over before Prepare(sTablaDestino) so the
                        ' template can resolve tables against it.
                        .SetCollTablasCatalogo(Me._oSchemaMan.CollTablas)
                        .Prepare(sTablaDestino)
                        .SetParent(Me)
                    End With

                    '' Agrego todos los Mapas (Tabla-Campo).
                    nRegsDc = dstDc.Tables(0).Rows.Count - 1
                    For nRowDc = 0 To nRegsDc
                        sTablaFuente = CStr(dstDc.Tables(0).Rows(nRowDc).Item("Tabla"))
                        sDatoSql = CStr(dstDc.Tables(0).Rows(nRowDc).Item("DatoSql"))
                        sCampoDestino = CStr(dstDc.Tables(0).Rows(nRowDc).Item("Campo_Destino"))

                        ' The same source table can appear on many mapping rows and under many
                        ' destinations. AddListTablaDestino records each destination it feeds, so
                        ' GetStrStoreProcedure can emit an insert block per destination inside
                        ' that source's cursor loop.
                        Me._oSchemaMan.AddTablaFuente(sTablaFuente, sTablaDestino)
                        oTablaFuente = Me._oSchemaMan.CollTablasFuente(sTablaFuente)
                        oTablaFuente.AddListTablaDestino(sTablaDestino)

                        oCampo = New cCampo
                        ' Fills sDefCampoDestino with this destination field's definition, which
                        ' oCampo.Prepare receives as its last argument.
                        Me._oATRepositorio.GetInfoDefCampoDestino(sTablaDestino, sCampoDestino, sDefCampoDestino)
                        If Not oCampo.Prepare(sDatoSql, sCampoDestino, oCSql, sDefCampoDestino) Then
                            bOk = False
                            ' Exit Try leaves on the first field that fails to prepare, with no
                            ' status message. Destinations completed before it keep their
                            ' templates.
                            Exit Try
                        Else
                            oCSql.AddCampoDestino(oCampo)
                        End If

                    Next
                    ' The template is attached only after all its fields are added. If dstDc is
                    ' Nothing, the destination stays registered without one.
                    oTablaDestino.SetSqlTemplate(oCSql)
                End If
            Next

        Catch ex As Exception
            bOk = False
            Me._ErrorFound = CStr(True)
            Me._Status = "No se pudo generar código Sql: " & ex.ToString
        End Try

        ' Assigning to the function name sets the return value.
        Prepare = bOk
    End Function

#End Region

#Region "Creacion del Sp"
    '''<remarks> 
    '''0. Crear el Sp ATExportaDatos.
    '''</remarks>   
    Public Function ExecuteCreaSP() As Boolean
        ' Runs the text from the last GetStrStoreProcedure call. It drops the existing procedure,
        ' replaces each " GO " separator with " ; " because GO is a client batch separator and not
        ' T-SQL, and cuts everything before "CREATE PROCEDURE" (the header comments and
        ' conditional drop). If that text is missing, IndexOf gives -1, Substring throws, and the
        ' Catch block reports it.
        Dim bOk As Boolean = True

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try
            ' ExecuteDromSP resets _ErrorFound and _Status itself and swallows drop errors, so a
            ' procedure that does not exist yet does not stop creation.
            Me.ExecuteDromSP()
            If Me._sLastSP.Length > 0 Then
                Me._sLastSP = Me._sLastSP.Replace(" GO ", " ; ")
                Dim nPos As Integer = Me._sLastSP.IndexOf("CREATE PROCEDURE")
                Me._sLastSP = Me._sLastSP.Substring(nPos)
                Me._oDAL.ExecNonQuery(Me._sLastSP, CommandType.Text)
            End If
        Catch ex As Exception
            bOk = False
            Me._ErrorFound = CStr(True)
            Me._Status = ex.Message
        End Try

        Return bOk
    End Function


    ''' <summary>
    ''' Adds a parameter only for each argument that has a value; omitted ones take the Null
    ''' defaults declared by OpenDeclSP. The names Area, FechaDesde, FechaHasta and pEmpresa match
    ''' that default declaration. FechaHasta is sent only together with FechaDesde.
    ''' </summary>
    Function ExecuteSP(Optional ByVal sArea As String = "", Optional ByVal FechaDesde As Date = Nothing, Optional ByVal FechaHasta As Date = Nothing, Optional ByVal sEmpresa As String = "") As Boolean
        Dim bOk As Boolean = True

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try

            'Crear los parámetros para ejecutar el Store Procedure
            Dim colParams As New elvavelDAL.ParameterCollection
            With colParams
                If sArea.Length > 0 Then
                    .Add("Area", sArea, "", ParameterDirection.Input, System.Data.DbType.String)
                End If

                If FechaDesde <> Nothing Then
                    .Add("FechaDesde", FechaDesde, "", ParameterDirection.Input, System.Data.DbType.DateTime)
                    If FechaHasta <> Nothing Then
                        .Add("FechaHasta", FechaHasta, "", ParameterDirection.Input, System.Data.DbType.DateTime)
                    End If
                End If

                If sEmpresa.Length > 0 Then
                    .Add("pEmpresa", sEmpresa, "", ParameterDirection.Input, System.Data.DbType.String)
                End If
            End With

            'Ejecutar ATExportaDatos
            Me._oDAL.ExecNonQuery(IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & NombreSP, CommandType.StoredProcedure, colParams)


        Catch ex As Exception
            bOk = False
            Me._ErrorFound = CStr(True)
            Me._Status = ex.Message
        End Try

        Return bOk
    End Function
    ''' <summary>
    ''' Drops the procedure only after GetStrStoreProcedure has produced text in this instance. Any
    ''' error is discarded, and the result is always True.
    ''' </summary>
    Public Function ExecuteDromSP() As Boolean
        Dim bOk As Boolean = True

        Me._ErrorFound = CStr(False)
        Me._Status = ""
        Try
            If Me._sLastSP.Length > 0 Then
                Me._oDAL.ExecNonQuery("DROP PROCEDURE " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & Me._NombreSP, CommandType.Text)
            End If

        Catch ex As Exception
        End Try

        Return bOk
    End Function

    '''<remarks>
    '''Texto del Sp según la especificación que dejó Prepare: borra la tabla destino del área pedida
    '''y, por cada tabla fuente, recorre con un cursor sus filas que cumplen la condición de tipo de
    '''documento; en cada fila y en el área de cada tabla destino obtiene su correlativo, el valor de
    '''cada campo destino y lo inserta. Queda en _sLastSP para ExecuteCreaSP.
    '''</remarks>
    Public Function GetStrStoreProcedure(ByVal sNombreSP As String, ByVal sParamsDecl As String, ByVal sNombreCursor As String, ByVal sCondCursor As String) As String
        ' Prepare must have run first: every destination needs a template, or the CType below
        ' fails. An empty sNombreSP or sParamsDecl falls back to the default name and the four
        ' default parameters.
        Dim sbSp As New StringBuilder
        Dim oTablaFuente As cTable
        Dim oTablaDestino As cTable
        Dim oCSql As cSqlTemplate
        Dim oCampo As cCampo
        Dim oCollCampos As Collection = Nothing
        Dim oCollCursor As New Collection
        Dim oCollDecls As New Collection
        Dim sTablaDestino As String
        Dim sTipoCorr As String = ""

        ' Every source table reuses this single cursor name, which works because CloseCursor
        ' deallocates it before the next DECLARE.
        If sNombreCursor.Length = 0 Then sNombreCursor = "CurDatos"
        If sCondCursor.Length = 0 Then sCondCursor = Me._oATRepositorio.CondTipoDocto()

        ' The header carries its own conditional DROP and a GO. ExecuteCreaSP cuts them off before
        ' running the text.
        sbSp.Append(GetHeaderSP(sNombreSP))
        sbSp.Append(OpenDeclSP(sNombreSP, sParamsDecl))

        'Variables: campos de los cursores, correlativos y campos destino, una vez cada nombre.
        For Each oTablaFuente In Me._oSchemaMan.CollTablasFuente
            Me._oSchemaMan.AddCamposToCollection(GetCamposCursor(oTablaFuente), oCollCursor)
        Next
        For Each oTablaDestino In Me._oSchemaMan.CollTablasDestino
            Me._oATRepositorio.GetInfoDefCampoDestino(oTablaDestino.Nombre, oTablaDestino.CorrelativoDest, sTipoCorr)
            oCampo = New cCampo
            oCampo.SetProps(oTablaDestino.CorrelativoDest)
            oCampo.SetDefTipo(sTipoCorr)
            ' The collection is keyed by name and a duplicate key throws, so destinations sharing
            ' a correlativo name declare one variable.
            If Not Me._oSchemaMan.ExiteItem(oCampo.Nombre, oCollDecls) Then oCollDecls.Add(oCampo, oCampo.Nombre)
            ' GetCollCamposDestino returns the template's fields through its ByRef argument, which
            ' is then merged into the declarations.
            CType(oTablaDestino.oSqlTemplate, cSqlTemplate).GetCollCamposDestino(oCollCampos)
            Me._oSchemaMan.AddCamposToCollection(oCollCampos, oCollDecls)
        Next
        sbSp.Append("DECLARE @CurTipoDocumento varchar(40)" & System.Environment.NewLine)
        sbSp.Append(GetDeclsCampos(oCollCursor, "Cur"))
        sbSp.Append(GetDeclsCampos(oCollDecls))
        sbSp.Append(Me._oATRepositorio.GetSqlGetTipoDocto())

        ' The delete blocks always test @Area by equality. The insert blocks may instead use the
        ' repository's CondArea predicate.
        For Each oTablaDestino In Me._oSchemaMan.CollTablasDestino
            sbSp.Append(GetIfCondAreaDel(oTablaDestino, oTablaDestino.Area))
            sbSp.Append(GetDeleteTabla(oTablaDestino))
            sbSp.Append(GetEndIfCondArea())
        Next

        For Each oTablaFuente In Me._oSchemaMan.CollTablasFuente
            ' The SELECT list and the FETCH INTO list come from the same collection, so columns
            ' and variables stay in the same order.
            oCollCursor = GetCamposCursor(oTablaFuente)
            sbSp.Append(DeclareCursor(sNombreCursor, "Select " & Me._oSchemaMan.GetLstCampos(oCollCursor, oTablaFuente.NombreCualificador & ".") & _
                                      " From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & oTablaFuente.NombreFisico & " " & oTablaFuente.sAlias & _
                                      " Where " & sCondCursor))
            sbSp.Append(OpenCursor(sNombreCursor))
            ' One fetch before the WHILE primes the loop, and the fetch at the end of the body
            ' advances it.
            sbSp.Append(FetchCursor(sNombreCursor, oCollCursor))
            sbSp.Append(BeginAbsWhile())
            For Each sTablaDestino In oTablaFuente.GetListTablasDestino
                oTablaDestino = Me._oSchemaMan.CollTablasDestino(sTablaDestino)
                oCSql = oTablaDestino.oSqlTemplate
                sbSp.Append(GetIfCondArea(oTablaDestino, oTablaDestino.Area))
                ' The correlativo is recomputed as max + 1 for every cursor row. If the
                ' destination's maximum is 41, successive rows insert 42, 43 and so on.
                sbSp.Append(GetSelectCorrelativoDest(oTablaDestino))
                oCSql.GetCollCamposDestino(oCollCampos)
                For Each oCampo In oCollCampos
                    sbSp.Append(oCSql.GetSelectCampoDestino(oCampo.Nombre, 0, True, "", oTablaFuente))
                Next
                sbSp.Append(GetInsertValuesCampos(0, oTablaDestino))
                sbSp.Append(GetEndIfCondArea())
            Next
            sbSp.Append(FetchCursor(sNombreCursor, oCollCursor))
            sbSp.Append(GetEnd())
            sbSp.Append(CloseCursor(sNombreCursor))
        Next
        ' Ends the procedure with the GO separator, which ExecuteCreaSP turns into " ; ".
        sbSp.Append(CloseDeclSP())

        ' Stored so that ExecuteDromSP and ExecuteCreaSP work from this exact text.
        Me._sLastSP = sbSp.ToString
        Return Me._sLastSP
    End Function

    'Campos de la tabla fuente que trae el cursor: los que no son virtuales.
    Private Function GetCamposCursor(ByVal oTabla As cTable) As Collection
        Dim oColl As New Collection
        Dim oCampo As cCampo
        For Each oCampo In oTabla.GetCollCampos
            If Not oCampo.IsVirtual Then oColl.Add(oCampo, oCampo.Nombre)
        Next
        Return oColl
    End Function

#End Region

#Region "GetCodigo Sql"

    '10. Template-Select.
    Public Function GetSelectCorrelativoDest(ByVal oTabla As cTable) As String
        ' With CorrelativoDest "Correlativo" and table "Documento" this produces "Select
        ' @Correlativo=coalesce(max(Correlativo), 0) From raltaren.Documento" followed by "Set
        ' @Correlativo = @Correlativo + 1". An empty table therefore starts at 1. It uses Nombre,
        ' not NombreFisico.
        Dim sSelectCorr As String = ""
        Dim sCorr As String = oTabla.CorrelativoDest

        sSelectCorr = "Select @" & sCorr & _
                        "=coalesce(max(" & sCorr & "), 0) " & _
                        "From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & oTabla.Nombre & _
                        System.Environment.NewLine & _
                        System.Environment.NewLine & _
                        "Set @" & sCorr & " = @" & sCorr & " + 1" & _
                        System.Environment.NewLine
        Return sSelectCorr
    End Function
    Public Function GetDeclsCampos(ByVal oCollCampos As Collection, Optional sPref As String = "") As String
        Dim oCampo As cCampo
        Dim sSql As New StringBuilder

        For Each oCampo In oCollCampos
            sSql.Append("DECLARE @" & sPref & oCampo.Nombre & "  " & _
                        oCampo.DefTipo & System.Environment.NewLine)

        Next
        Return sSql.ToString
    End Function
    '12. InsertSql (TablaX)
    Public Function GetInsertValuesCampos(ByVal lPos As Long, _
                                          ByVal oTabla As cTable) As String
        Dim oCollCampos As Collection
        Dim oCampo As cCampo
        Dim oSqlTempl As cSqlTemplate
        Dim sSql As New StringBuilder
        Dim sPref As String = ""
        Dim sCorr As String = ""

        oSqlTempl = oTabla.oSqlTemplate


        sSql.Append("Insert Into " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & oTabla.Nombre & "(")

        oSqlTempl.GetCollCamposDestino(oCollCampos)

        'Por defecto no debiera exitir Empresa, pero por si acaso.
        oCampo = New cCampo
        oCampo.Nombre = "Empresa"
        ' The keyed Add throws if the destination fields already contain Empresa.
        oCollCampos.Add(oCampo, oCampo.Nombre)
        'Si es correlativo, lo obtengo del SP.
        sCorr = oTabla.CorrelativoDest

        Dim sLstCampos As String = sCorr
        For Each oCampo In oCollCampos
            sLstCampos = sLstCampos & IIf(sLstCampos.Length > 0, ",", "") & oCampo.Nombre
        Next

        sSql.Append(sLstCampos)

        sSql.Append(") " & System.Environment.NewLine & "VALUES (")

        ' With no correlativo the value list starts at the first field. sCorr now serves as the
        ' value accumulator.
        If sCorr.Length > 0 Then sCorr = "@" & sCorr
        For Each oCampo In oCollCampos
            sPref = ""
            ' Empresa comes from the cursor variable, meaning the source row's company, while
            ' every other value uses the destination variables computed inside the loop.
            If oCampo.Nombre = "Empresa" Then sPref = "Cur"
            sCorr = sCorr & _
                    IIf(sCorr.Length > 0, ",", "") & "@" & sPref & oCampo.Nombre
        Next

        sSql.Append(sCorr)

        sSql.Append(") " & System.Environment.NewLine)

        Return sSql.ToString

    End Function
    ''' <summary>
    ''' Unconditional delete text. GetStrStoreProcedure wraps it between GetIfCondAreaDel and
    ''' GetEndIfCondArea so that it only runs for the matching area.
    ''' </summary>
    Public Function GetDeleteTabla(ByVal oTabla As cTable) As String
        Dim sSql As String = ""

        sSql = "Delete from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & oTabla.Nombre & _
                        System.Environment.NewLine

        Return sSql

    End Function

#End Region


#Region "Inernals"
    ''' <summary>
    ''' Header comment lines carrying today's date, SET options, and a drop of the procedure if
    ''' sysobjects lists it. The existence test uses the bare name while the DROP uses the
    ''' schema-qualified one. A GO separator closes the header.
    ''' </summary>
    Private Function GetHeaderSP(Optional ByVal sNombreSP As String = "") As String
        Dim sbCode As New System.Text.StringBuilder
        If sNombreSP.Length = 0 Then
            sNombreSP = Me._NombreSP
        End If

        With sbCode
            .Append("--Store Procedure: " & sNombreSP & System.Environment.NewLine)
            .Append("--Descripción: Permite exportar datos según especificación." & System.Environment.NewLine)
            .Append("--             Este Store procedure ha sido generado automáticamente." & System.Environment.NewLine)
            .Append("--Fecha: " & CStr(Today) & System.Environment.NewLine)
            .Append("--Autor: Desarrollo Raltaren" & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine)
            .Append("SET QUOTED_IDENTIFIER  OFF    SET ANSI_NULLS  ON " & System.Environment.NewLine & System.Environment.NewLine)
            .Append("IF EXISTS (SELECT name FROM sysobjects WHERE name = '" & sNombreSP & "' AND type = 'P') " & System.Environment.NewLine)
            .Append("    DROP PROCEDURE " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & sNombreSP & "  " & System.Environment.NewLine)
            .Append(GetSepStament())
        End With

        Return sbCode.ToString
    End Function

    ''' <summary>
    ''' The spaces on both sides are part of the token ExecuteCreaSP searches for, " GO ".
    ''' </summary>
    Private Function GetSepStament() As String
        Dim sSep As String = " " & "GO" & " " & System.Environment.NewLine
        Return sSep
    End Function

    ''' <summary>
    ''' The default parameter names must stay in step with those ExecuteSP sends. Every default is
    ''' Null so that callers can leave any of them out.
    ''' </summary>
    Private Function OpenDeclSP(Optional ByVal sNombre As String = "", Optional ByVal sParamsDecl As String = "") As String
        Dim sOpenDecl As String

        Dim sbSp As New System.Text.StringBuilder

        If sParamsDecl.Length = 0 Then
            sParamsDecl = "@Area varchar(25) = Null"
            sParamsDecl = sParamsDecl & ", @FechaDesde datetime=Null"
            sParamsDecl = sParamsDecl & ", @FechaHasta datetime=Null"
            sParamsDecl = sParamsDecl & ", @pEmpresa varchar(20)=Null"
        End If
        If sNombre.Length = 0 Then
            sNombre = Me._NombreSP
        End If

        With sbSp
            .Append("CREATE PROCEDURE " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & sNombre & System.Environment.NewLine)
            .Append("  " & sParamsDecl & System.Environment.NewLine)
            .Append(" WITH ENCRYPTION " & System.Environment.NewLine)
            .Append(" AS " & System.Environment.NewLine)
        End With

        sOpenDecl = sbSp.ToString
        sbSp = Nothing

        Return sOpenDecl

    End Function


    ''' <summary>
    ''' READ_ONLY because the loop only reads source rows into variables.
    ''' </summary>
    Private Function DeclareCursor(ByVal sNombre As String, _
                                   ByVal sSelect As String) As String
        Dim sDeclare As String

        Dim sbSql As New System.Text.StringBuilder

        With sbSql
            .Append("DECLARE " & sNombre & " CURSOR READ_ONLY FOR " & System.Environment.NewLine)
            .Append("  " & sSelect & System.Environment.NewLine)
        End With

        sDeclare = sbSql.ToString

        sbSql = Nothing
        Return sDeclare
    End Function

    Private Function OpenCursor(ByVal sNombre As String) As String
        Dim sOpenSql As String
        Dim sbSql As New System.Text.StringBuilder

        With sbSql
            .Append("OPEN " & sNombre & System.Environment.NewLine)
        End With

        sOpenSql = sbSql.ToString
        sbSql = Nothing

        Return sOpenSql

    End Function

    Private Function FetchCursor(ByVal sNombre As String, _
                                  ByVal oCollCampos As Collection) As String
        Dim sFetchSql As String
        Dim sbSql As New System.Text.StringBuilder

        With sbSql
            .Append("FETCH NEXT FROM " & sNombre & " INTO  ")
            .Append(Me.GetLstCamposParam(oCollCampos, "Cur") & System.Environment.NewLine)
        End With

        sFetchSql = sbSql.ToString
        sbSql = Nothing
        Return sFetchSql
    End Function

    ''' <summary>
    ''' The loop runs while the last fetch returned a row and no error is flagged, and opens its own
    ''' BEGIN. GetEnd in GetStrStoreProcedure closes it.
    ''' </summary>
    Private Function BeginAbsWhile() As String
        Dim sWhile As String
        Dim sbSql As New System.Text.StringBuilder

        sWhile = ""

        With sbSql
            .Append("WHILE @@FETCH_STATUS = 0 and @@ERROR = 0 " & System.Environment.NewLine)
            .Append(Me.GetBegin)
        End With

        sWhile = sbSql.ToString
        sbSql = Nothing

        Return sWhile
    End Function

    Private Function GetIfCondArea(ByVal oTable As cTable, ByVal sArea As String) As String
        Dim sIf As String
        Dim sbSql As New StringBuilder

        sIf = ""

        Dim sCondArea As String = ""
        ' Incorpora la obtencion del predicado asociado al area a cargo del repositorioDb.
        '------------------------------------------------------------------------------------
        sCondArea = Me._oATRepositorio.CondArea(sArea)
        With sbSql
            If sCondArea.Length = 0 Then
                .Append("IF  @Area='" & Replace(sArea, "'", "''") & "'" & System.Environment.NewLine)
            Else
                .Append("IF " & sCondArea & System.Environment.NewLine)
            End If

            .Append(Me.GetBegin)

        End With

        sIf = sbSql.ToString
        sbSql = Nothing

        Return sIf
    End Function


    Private Function GetIfCondAreaDel(ByVal oTable As cTable, ByVal sArea As String) As String
        Dim sIf As String
        Dim sbSql As New StringBuilder

        sIf = ""

        With sbSql
            .Append("IF  @Area='" & Replace(sArea, "'", "''") & "'" & System.Environment.NewLine)

            .Append(Me.GetBegin)

        End With

        sIf = sbSql.ToString
        sbSql = Nothing

        Return sIf
    End Function

    ''' <summary>
    ''' Each GetIfCondArea or GetIfCondAreaDel must be followed by exactly one of these, or the
    ''' BEGIN/END pairs in the procedure text stop matching.
    ''' </summary>
    Private Function GetEndIfCondArea() As String
        Dim sEnd As String
        Dim sbSql As New StringBuilder

        sEnd = ""

        With sbSql
            .Append(Me.GetEnd)
        End With

        sEnd = sbSql.ToString
        sbSql = Nothing

        Return sEnd
    End Function

    Private Function GetBegin() As String
        Dim sBegin As String
        Dim sbSql As New StringBuilder

        sBegin = ""

        With sbSql
            .Append("BEGIN " & System.Environment.NewLine)
        End With

        sBegin = sbSql.ToString
        sbSql = Nothing

        Return sBegin
    End Function

    Private Function GetEnd() As String
        Dim sEnd As String
        Dim sbSql As New StringBuilder

        sEnd = ""

        With sbSql
            .Append("END " & System.Environment.NewLine)
        End With

        sEnd = sbSql.ToString
        sbSql = Nothing

        Return sEnd
    End Function

    Private Function GetLstCamposParam(ByVal oCollCampos As Collection, Optional ByVal sPref As String = "") As String
        Dim oCampo As cCampo
        Dim sParams As String = ""
        Dim sTmp As String = ""
        If oCollCampos Is Nothing Then
            Return sParams
        End If
        For Each oCampo In oCollCampos
            sTmp = sTmp & IIf(sTmp.Length > 0, ",", "") & "@" & sPref & oCampo.Nombre
        Next

        sParams = sTmp
        Return sParams
    End Function


    ''' <summary>
    ''' DEALLOCATE frees the cursor name so the next source table can DECLARE the same name again.
    ''' </summary>
    Private Function CloseCursor(ByVal sNombre As String) As String
        Dim sClose As String
        Dim sbSql As New System.Text.StringBuilder

        With sbSql
            .Append("CLOSE " & sNombre & System.Environment.NewLine)
            .Append("DEALLOCATE " & sNombre & System.Environment.NewLine)
        End With

        sClose = sbSql.ToString
        sbSql = Nothing

        Return sClose
    End Function

    ''' <summary>
    ''' The body has no closing END of its own. The procedure text simply ends at this separator.
    ''' </summary>
    Private Function CloseDeclSP() As String
        Return Me.GetSepStament
    End Function

#End Region

End Class
#End Region
