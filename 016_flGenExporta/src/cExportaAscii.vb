' Exports the tables of each configured area from the database into delimited text files, one file
' per area. SetConfig prepares the data access object, the repository and the output options, and
' must run before any export. ExportarAreas asks the repository for the company's areas and hands
' each to ExportarArea. ExportarArea loads the area's tables into colTablasActual, then for each
' table builds a SELECT with GetSql, runs it in GetDataTable and writes its rows with
' WriteDataTable, which formats each row through GetStringLine. Any failing step records its
' exception message in the shared ErrorFound and Status pair.
Imports welreLix
Imports welreLix.elvavelDAL
Imports ElvavelConfig

Public Class cExportaAscii
    Public TEmpresa As String = ""
    Public sUsuario As String = ""
    '---Parametros
    Public IncluirImportaciones As Boolean = True
    Public IncluirExportaciones As Boolean = True
    Private sPathSalida As String = ""
    '---AT
    Private oATRep As cATRepositorioDb = New cATRepositorioDb
    ''' <summary>
    ''' Tables of the area being exported. WriteDataTable compares against its first element, so it
    ''' must hold the current area's tables while that area is written.
    ''' </summary>
    Private colTablasActual As Collection = New Collection
    Private sAreaActual As String = ""
    '---IdEmpresa y Sufijos
    Private sIdEmpresa As String = ""
    Private sSufijo As String = ""
    Private sExtension As String = "txt"
    Private sSep As String = "|"
    Private bSepFinal As Boolean = False

    Private _oDAL As DataAccess = New DataAccess()
    Private _oConfig As Settings

    Public ReadOnly Property ErrorFound() As Boolean
        Get
            Return bErrorFound
        End Get
    End Property

    Private bErrorFound As Boolean = False
    Public ReadOnly Property Status() As String
        Get
            Return sStatus
        End Get
    End Property
    Private sStatus As String = ""

    Public Property IdEmpresa() As String
        Get
            Return sIdEmpresa
        End Get
        Set(ByVal Value As String)
            sIdEmpresa = Value
        End Set
    End Property
    Public Property Sufijo() As String
        Get
            Return sSufijo
        End Get
        Set(ByVal Value As String)
            sSufijo = Value
        End Set
    End Property
    Public ReadOnly Property Extension() As String
        Get
            Return sExtension
        End Get
    End Property
    Public ReadOnly Property SepFinal() As Boolean
        Get
            Return bSepFinal
        End Get
    End Property

    ''' <summary>
    ''' Sets the error flag and status to whatever the caller passes; with no arguments it clears
    ''' them.
    ''' </summary>
    Public Sub ResetStatus(Optional ByVal blnErrorFound As Boolean = False, Optional ByVal strStatus As String = "")
        bErrorFound = blnErrorFound
        sStatus = strStatus
    End Sub

    Public Sub SetConfig(ByVal oConf As Settings, Optional ByVal sEmpresa As String = "", Optional ByVal strUsuario As String = "", Optional ByVal sCnn As String = "", Optional ByVal strExtension As String = "txt", Optional ByVal strPathSalida As String = "", Optional ByVal blnSepFinal As Boolean = False)
        _oConfig = oConf
        TEmpresa = sEmpresa
        sUsuario = strUsuario
        _oDAL.SetConfig(_oConfig)
        ' The repository starts without company or user; CargarATSchemaArea reconfigures it with
        ' TEmpresa and sUsuario before it loads tables.
        oATRep.SetConfig(_oConfig, "", "", "", "")
        ' The sCnn argument is used only when the settings gave the data access object no
        ' connection string.
        If _oDAL.ConnectionString.Trim.Length = 0 Then _oDAL.ConnectionString = sCnn
        sExtension = strExtension
        sPathSalida = strPathSalida
        bSepFinal = blnSepFinal
    End Sub
#Region "At"
    ''' <summary>
    ''' Always returns True; a failure in the repository calls propagates to the caller as an
    ''' exception.
    ''' </summary>
    Public Function CargarATSchemaArea(ByVal strArea As String) As Boolean
        Dim bReturn As Boolean = True

        sAreaActual = strArea
        oATRep.SetConfig(_oConfig, TEmpresa, sUsuario, "", "")
        oATRep.GetCollTablasDestino(colTablasActual, sAreaActual, "", TEmpresa, sUsuario)

        Return bReturn
    End Function
#End Region

    Public Function ExportarAreas() As Boolean
        Dim bReturn As Boolean = True
        Dim collAreas As ArrayList = New ArrayList
        Dim sArea As String

        ' With no areas the loop does nothing and the result stays True.
        oATRep.GetCollAreasDisponibles(collAreas, TEmpresa)

        For Each sArea In collAreas
            ' Stops at the first area that fails, so later areas are not exported. Status then
            ' holds that area's error.
            bReturn = ExportarArea(sArea)
            If Not bReturn Then Exit For
        Next

        Return bReturn
    End Function

    Public Function ExportarArea(ByVal strArea As String) As Boolean
        Dim bReturn As Boolean = True
        Dim tblTabla As cTable
        Dim dtBase As DataTable

        ' Each area starts with a cleared error state, so Status only reflects the last area
        ' attempted.
        bErrorFound = False
        sStatus = ""

        sAreaActual = strArea
        Try
            ' Cleared first so the collection holds only what the load for this area adds.
            colTablasActual.Clear()
            CargarATSchemaArea(sAreaActual)

            dtBase = New DataTable
            For Each tblTabla In colTablasActual
                ' dtBase is passed ByRef and replaced by the query result for this table.
                bReturn = GetDataTable(dtBase, tblTabla)
                If Not bReturn Then Exit For
                ' Every table of the area is written to the same file name, built from the area
                ' code, IdEmpresa, Sufijo and the extension; the tables after the first are appended.
                bReturn = WriteDataTable(dtBase, tblTabla, sPathSalida & "\" & GetFileNameArea(sAreaActual), sSep, bSepFinal)
                If Not bReturn Then Exit For
            Next
        Catch ex As Exception
            bReturn = False
            bErrorFound = True
            sStatus = ex.Message
        End Try
        Return bReturn
    End Function

    Private Function GetDataTable(ByRef oDt As DataTable, ByVal oTbl As cTable) As Boolean
        Dim bReturn As Boolean = True
        Dim dsDS As DataSet
        Dim sSQL As String

        ' On failure the caller's table reference is left as Nothing.
        oDt = Nothing
        Try
            sSQL = GetSql(oTbl)
            dsDS = _oDAL.ExecDataSet(sSQL, CommandType.Text)
            oDt = dsDS.Tables(0)
        Catch ex As Exception
            bReturn = False
            bErrorFound = True
            sStatus = ex.Message
        End Try
        Return bReturn
    End Function

    Private Function GetSql(ByVal oTbl As cTable) As String
        Dim sReturn As String = ""
        Dim oCampo As cCampo
        Dim sCampoList As String = ""
        Dim oColl As Collection

        oColl = oTbl.GetCollCampos
        For Each oCampo In oColl
            ' Stored fields go into the query by name, and a field with an Eval expression as that
            ' expression named by itself, the name GetStringLine reads; a virtual one without it is left out.
            If oCampo.Eval.Trim.Length = 0 And Not oCampo.IsVirtual Then
                sCampoList &= IIf(sCampoList.Length > 0, ", ", "") & oCampo.Nombre
            ElseIf oCampo.Eval.Trim.Length > 0 Then
                sCampoList &= IIf(sCampoList.Length > 0, ", ", "") & oCampo.Eval & " As [" & oCampo.Eval.Replace("]", "]]") & "]"
            End If
        Next
        ' For example, fields Codigo and Eval "Importe*2" on table T give "Select Codigo,
        ' Importe*2 As [Importe*2] From T", prefixed with UsrEsquema and a dot when UsrEsquema is
        ' not empty.
        sReturn = "Select " & sCampoList & " From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & oTbl.NombreFisico
        Return sReturn
    End Function

    Private Function WriteDataTable(ByVal oDt As DataTable, ByVal oTbl As cTable, ByVal sFileName As String, Optional ByVal strSep As String = "|", Optional ByVal blnSepFinal As Boolean = False) As Boolean
        Dim bReturn As Boolean = True
        Dim iFile As Integer
        Dim oRow As DataRow
        Dim collFields As Collection
        Dim strLine As String = ""

        Try
            iFile = FreeFile()
            ' The area's first table creates the file or empties an existing one; the others append to it.
            FileOpen(iFile, sFileName, IIf(oTbl Is colTablasActual(1), OpenMode.Output, OpenMode.Append))
            collFields = oTbl.GetCollCampos
            For Each oRow In oDt.Rows
                strLine = GetStringLine(oRow, collFields, strSep)
                ' With separator "|" a row A, B becomes "A|B", or "A|B|" when the trailing
                ' separator is on.
                If blnSepFinal Then strLine &= strSep
                PrintLine(iFile, strLine)
            Next
            FileClose(iFile)
        Catch ex As Exception
            bReturn = False
            bErrorFound = True
            sStatus = ex.Message
            ' Closes the file handle if the error came after it was obtained, so it is not left
            ' open.
            If iFile <> 0 Then FileClose(iFile)
        End Try
        Return bReturn
    End Function

    Public Function GetStringLine(ByVal oRow As DataRow, ByVal oCollFields As Collection, Optional ByVal strSep As String = "|") As String
        Dim sReturn As String = ""
        Dim oCampo As cCampo
        Dim sCampoName As String = ""
        Dim sCampoLine As String = ""
        Dim sCampoVal As String = ""

        ' Columns are read by the same name GetSql gave them, Nombre or the Eval text. Fields
        ' whose IdInterno is not zero are left out of the line.
        For Each oCampo In oCollFields
            If oCampo.Eval.Trim.Length = 0 Then
                sCampoName = oCampo.Nombre
            Else
                sCampoName = oCampo.Eval
            End If
            If oCampo.IdInterno = 0 Then
                ' Converts each value through GetDbVal with "String".
                sCampoVal = welreLix.valsaVik.valsaVik.GetDbVal(oRow(sCampoName), "String")
                sCampoLine &= IIf(sCampoLine.Length > 0, strSep, "") & sCampoVal
            End If
        Next
        sReturn = sCampoLine
        Return sReturn
    End Function

    Private Function GetFileNameArea(ByVal strArea As String) As String
        Dim strReturn As String = ""

        ' For example, with IdEmpresa "01", Sufijo "A" and extension "txt", VENTAS gives
        ' "V01A.txt" and TIPOCAMBIO gives "01.tc", ignoring Sufijo and the extension. Any other
        ' area gives an empty name.
        Select Case strArea
            Case "COMPRAS"
                strReturn = "C" & sIdEmpresa & sSufijo & "." & sExtension
            Case "VENTAS"
                strReturn = "V" & sIdEmpresa & sSufijo & "." & sExtension
            Case "FORMAPAGO"
                strReturn = "F" & sIdEmpresa & sSufijo & "." & sExtension
            Case "DUA"
                strReturn = sIdEmpresa & sSufijo & ".dua"
            Case "TIPOCAMBIO"
                strReturn = sIdEmpresa & ".tc"
        End Select

        Return strReturn
    End Function
End Class
