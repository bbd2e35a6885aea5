' Looks up the document type that a mapping table assigns to an area code and company, and counts
' a company's rows in the table tied to that area. SetContext must run first, since Load and
' GetNumRegs both query through the data access object it takes from the flGenSP context. Load
' sets the code and company that GetNumRegs later uses to pick its table. Both queries put the
' schema from flGenSP.UsrEsquema before the table name when that schema is not empty.
Imports welreLix.elvavelDAL
Public Class Area
    Private pCodEmpresa As String = ""
    Private pCodigo As String = ""
    Private pCodTipoDocto As String = ""
    ''' <summary>
    ''' Set only by SetContext and stays Nothing until that call.
    ''' </summary>
    Private _oDAL As DataAccess
    Public Property Codigo() As String
        Get
            Return pCodigo
        End Get
        Set(ByVal Value As String)
            pCodigo = Value
        End Set
    End Property
    Public Property CodTipoDocto() As String
        Get
            Return pCodTipoDocto
        End Get
        Set(ByVal Value As String)
            pCodTipoDocto = Value
        End Set
    End Property
    Public Property Empresa() As String
        Get
            Return pCodEmpresa
        End Get
        Set(ByVal Value As String)
            pCodEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' An empty argument falls back to the stored code or company, and the values used are stored
    ''' back. If no row matches, the document type keeps its earlier value. The function returns
    ''' True on every path shown.
    ''' </summary>
    Public Function Load(Optional ByVal sCodigo As String = "", Optional ByVal sEmpresa As String = "") As Boolean
        Dim bReturnValue As Boolean = True
        Dim sSql As String = "Select TipoDocto from " & IIf(flGenSP.UsrEsquema.Length > 0, flGenSP.UsrEsquema & ".", "") & "ATMapTDoctos Where Empresa= '$EMPRESA$' and Area='$CODIGO$'"
        Dim oReader As IDataReader
        If sCodigo.Length = 0 Then
            sCodigo = pCodigo
        End If
        pCodigo = sCodigo
        If sEmpresa.Length = 0 Then
            sEmpresa = pCodEmpresa
        End If
        pCodEmpresa = sEmpresa
        ' Doubling quotes keeps a value such as O'Brien inside the SQL literal as O''Brien.
        sSql = sSql.Replace("$EMPRESA$", pCodEmpresa.Replace("'", "''"))
        sSql = sSql.Replace("$CODIGO$", pCodigo.Replace("'", "''"))
        oReader = _oDAL.ExecDataReader(sSql, CommandType.Text)
        If Not oReader Is Nothing Then
            Try
                If oReader.Read() Then
                    pCodTipoDocto = oReader("TipoDocto")
                End If
            Finally
                oReader.Close()
            End Try
        End If
        Return bReturnValue
    End Function
    Public Function GetNumRegs(ByRef lCantidad As Long) As Boolean
        Dim bReturnValue As Boolean = True
        Dim Tabla As String = ""
        Dim sSql As String
        Dim oReader As IDataReader
        lCantidad = 0
        ' ToUpper makes the match case-insensitive. Any code other than these seven leaves Tabla
        ' empty, so only the schema prefix comes before Where.
        If pCodigo.ToUpper = "COMPRAS" Then
            Tabla = "ATCompras"
        ElseIf pCodigo.ToUpper = "COMPRASAIR" Then
            Tabla = "ATComprasAir"
        ElseIf pCodigo.ToUpper = "VENTAS" Then
            Tabla = "ATVentas"
        ElseIf pCodigo.ToUpper = "IMPORTACIONES" Then
            Tabla = "ATImportacion"
        ElseIf pCodigo.ToUpper = "IMPORTACIONESAIR" Then
            Tabla = "ATImportacionAir"
        ElseIf pCodigo.ToUpper = "EXPORTACIONES" Then
            Tabla = "ATExportacion"
        ElseIf pCodigo.ToUpper = "EXPORTACIONESAIR" Then
            Tabla = "ATExportacionAir"
        End If

        sSql = "Select Count(*) as Cantidad from " & IIf(flGenSP.UsrEsquema.Length > 0, flGenSP.UsrEsquema & ".", "") & Tabla & " Where Empresa='$EMPRESA$'"
        sSql = sSql.Replace("$EMPRESA$", pCodEmpresa.Replace("'", "''"))
        oReader = _oDAL.ExecDataReader(sSql, CommandType.Text)
        If Not oReader Is Nothing Then
            ' Count(*) returns exactly one row, so the result of Read is not checked.
            oReader.Read()
            lCantidad = oReader("Cantidad")
            oReader.Close()
        End If
        Return bReturnValue
    End Function
    Public Sub SetContext(ByVal oGenSp As flGenSP)
        _oDAL = oGenSp.GetDal
    End Sub
End Class
