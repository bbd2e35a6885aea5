' Holds the shared state of a report module: the report names found in the application's report
' folder, filter values and label flags for the chosen report, and company settings read from the
' database. DBInitialize scans the report folder into pReportsFile and then loads the user's
' document-type restrictions and the currency and quantity decimals into the Sys fields. Leer_Rpt
' is called for one report at a time and turns the key=value pairs in that report's comments into
' the EtiX flag and text pairs, using GetTextElementIi to pick each value. ListValue supplies the
' fixed option lists for the condition, concept and validity columns.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports System.DateTime
Imports System.Data.SqlClient

Partial Public Class DBTable

    ''' <summary>
    ''' Number of valid names in pReportsFile; only indexes 0 to ReportsCount - 1 are filled by the
    ''' latest scan, so later slots may hold names from an earlier scan.
    ''' </summary>
    Public ReportsCount As Long 'Keep count of the number of Reports
    ''' <summary>
    ''' Starts with indexes 0 to 50 and grows when more report names are found.
    ''' </summary>
    Public pReportsFile(50) As String 'Contents of all files information
    Public reportName As String 'Current Folder name (PRODUCTOS / UBICACION / ..)
    Public Report As CrystalDecisions.CrystalReports.Engine.ReportDocument
    '
    Public Periodo As String
    Public Periodof As String
    Public Producto As String
    Public ClaseDocto As String
    Public TipoDocto As String
    Public CliProv As String
    Public ClaseFol As String
    Public NroDoctoIni As String
    Public NroDoctoFin As String
    Public FechaFin As Date
    Public FechaIni As Date
    Public TipoProd As String
    Public Cliente As String
    Public Proveedor As String
    Public ProdIni As String
    Public ProdFin As String
    Public CondicionA As String
    Public CondicionB As String
    Public ConceptoA As String
    Public ConceptoB As String
    Public ValorA As String
    Public ValorB As String
    Public Logico As Boolean
    Public DoctoPropio As Boolean
    Public CliIni As String
    Public CliFin As String
    Public ProvIni As String
    Public ProvFin As String
    Public CcostoIni As String
    Public CcostoFin As String
    Public VendIni As String
    Public VendFin As String
    Public CompraIni As String 'Comprador / Analista
    Public CompraFin As String 'Comprador / Analista
    Public LocalIni As String
    Public LocalFin As String
    Public ZonaIni As String
    Public ZonaFin As String
    Public FechaEntregaIni As String
    Public FechaEntregaFin As String
    Public CFGColocaTipodocto As String
    Public ColocaUbicacion As Boolean
    Public AnalIni As String
    Public TipoCtaCte As String
    Public Vigencia As String
    Public ChkAgrCliente As Boolean

    '
    Public EtiProducto As Boolean
    ''' <summary>
    ''' Each EtiX flag is paired with an EtiXTxt text, and Leer_Rpt sets the flag to True exactly
    ''' when the report's comments yield a non-empty text for that key.
    ''' </summary>
    Public EtiProductoTxt As String
    Public EtiCliente As Boolean
    Public EtiClienteTxt As String
    Public EtiProveedor As Boolean
    Public EtiProveedorTxt As String
    Public EtiCentroCosto As Boolean
    Public EtiCentroCostoTxt As String
    Public EtiVendedor As Boolean
    Public EtiVendedorTxt As String
    Public EtiComprador As Boolean 'Comprador / Analista
    Public EtiCompradorTxt As String 'Comprador / Analista
    Public EtiLocal As Boolean
    Public EtiLocalTxt As String
    Public ETizona As Boolean
    Public EtiZonaTxt As String
    Public EtiAnalisis As Boolean
    Public EtiAnalisisTxt As String
    Public EtiTipoDocto As Boolean
    Public EtiTipoDoctoTxt As String
    Public EtiPeriodo As Boolean
    Public EtiPeriodoTxt As String
    Public EtiClases As Boolean
    Public EtiClaseFol As Boolean

    Public EtiClasesTxt As String
    Public EtiSistema As Boolean
    Public EtiSistemaTxt As String
    Public EtiOrden As Boolean
    Public EtiOrdenTxt As String

    Public EtiTInv As Boolean
    Public EtiTInvTxt As String

    Public EtiFechaEntrega As Boolean
    Public EtiFechaEntregaTxt As String
    '
    Public IncFiltros As Boolean
    Public BoCerrado As Boolean

    ''' <summary>
    ''' The Sys fields are company settings filled by Program_Initialize, so they hold their
    ''' defaults until DBInitialize has run.
    ''' </summary>
    Public SysEmpresa As String
    Public SysFormatNum As String
    Public SysFormatNumI As String
    Public SysFormatNumB As String
    Public SysFormatNumC As String
    Public SysFormatNumIP As String
    ''' <summary>
    ''' Set to 0 together with the "###,##0" format, which prints whole numbers with thousands
    ''' grouping, for example 1234567 as 1,234,567.
    ''' </summary>
    Public SysDecimales As Integer
    Public SysDecimalesI As Integer
    Public SysDecimalesB As Integer
    Public SysDecimalesIP As Integer
    Public SysDecimalesBP As Integer
    Public SysDecimalesC As Integer

    Public SysAprobacion As Boolean
    Public SysModifPrecio As Boolean

    ''' <summary>
    ''' Comma-separated list of quoted document types, such as 'A','B', that the current user may
    ''' not read; it is empty when every type is readable.
    ''' </summary>
    Public TipoDoctoSeg As String
    Public UsrRaltaren As String
    Public SysMoneda As String

    '+-------------------------------------------------------------------------------+
    '|__LECTURA DE DATOS INICIALES                                                   |                                 |
    '+-------------------------------------------------------------------------------+
    Public Function DBInitialize() As Boolean
        ' A nonzero result from the report scan stops initialization before any database setting
        ' is read, and the function then returns False.
        If LoadReportsFile() <> 0 Then DBInitialize = False : Exit Function

        ' Runs after the folder scan, so a failed scan leaves every Sys field at its default.
        Call Program_Initialize()
        DBInitialize = True
    End Function


    ''' <summary>
    ''' Runs its queries one after another on the shared connection, closing each reader before the
    ''' command is reused, because a SqlConnection allows only one open reader unless multiple
    ''' active result sets are enabled.
    ''' </summary>
    Private Sub Program_Initialize()
        Dim RdoP As SqlClient.SqlDataReader
        Dim cmdTmp As New SqlCommand
        Dim cmdTmp2 As New SqlCommand
        Dim cmdTmpX As New SqlCommand
        Dim TxtSQL As String
        Dim BoTodos As Boolean

        ' Selects the company's document types that have no read permission ('r' inside permisos)
        ' for this user or for the '*' wildcard user.
        TxtSQL = " Select tipodocto from tipodocumento t where empresa = @Empresa and tipodocto not in (  select tipodocto from tipodocumentoseg where empresa = @Empresa and (usr = @User or usr = '*')  and permisos like '%r%' ) "
        cmdTmp.CommandText = TxtSQL
        cmdTmp.Parameters.Clear()
        cmdTmp.Parameters.AddWithValue("@Empresa", MyAudit.empresa & "")
        cmdTmp.Parameters.AddWithValue("@User", MyAudit.Usuario & "")
        cmdTmp.Connection = oConexion
        cmdTmp.CommandTimeout = 0
        RdoP = cmdTmp.ExecuteReader
        ' The first Read happens before the loop, so an empty result adds nothing to TipoDoctoSeg,
        ' and each later Read decides whether another row is appended.
        BoTodos = True
        If RdoP.Read = True Then
            Do While BoTodos = True
                TipoDoctoSeg = TipoDoctoSeg & "'" & Sql2Vb(RdoP("Tipodocto"), 8) & "',"
                If Not RdoP.Read Then
                    BoTodos = False
                End If
            Loop
        End If

        ' Drops the trailing comma left by the loop, so "'A','B'," becomes "'A','B'".
        If Len(TipoDoctoSeg) > 0 Then
            TipoDoctoSeg = Left(TipoDoctoSeg, Len(TipoDoctoSeg) - 1)
        End If

        RdoP.Close()

        UsrRaltaren = "RALTAREN"

        ' Heading for the message shown when a required configuration row is missing.
        Dim MsgFalt As String = "No existe definición de parámetros, revise la sgte. Configuración : " & vbCr & vbCr

        SysDecimales = 0
        SysFormatNum = "###,##0"

        ' MONEDA BASE
        TxtSQL = " SELECT Texto , Valor3 , valor1 FROM Gen_Tabcod WHERE empresa=@Empresa and tipo='CONFIG.EMPRESA' and codigo='MONEDA' "
        ' Reads the base currency code and its price decimals; when the row is missing, a message
        ' is shown and SysMoneda stays unset.
        cmdTmp.CommandText = TxtSQL
        cmdTmp.Parameters.Clear()
        cmdTmp.Parameters.AddWithValue("@Empresa", MyAudit.empresa & "")
        cmdTmp.Connection = oConexion
        cmdTmp.CommandTimeout = 0
        RdoP = cmdTmp.ExecuteReader
        If RdoP.Read = True Then
            SysMoneda = Sql2Vb(RdoP("Texto"), 8)
            SysDecimalesBP = Sql2Vb(RdoP("Valor3"), 20)
        Else
            MsgBox(MsgFalt & "- No está definida la moneda base en el sistema. " + Chr(13), MsgBoxStyle.Information)
        End If
        RdoP.Close()

        'DECIMALES QUE DEFINE LA MONEDA PRINCIPAL
        TxtSQL = "SELECT Codigo, Valor1 Paridad, Valor2 Decim, Valor3 DecimPrecio FROM Gen_Tabcod WHERE tipo = 'GEN_MONEDA' and empresa = @Empresa and Codigo = @Moneda ORDER BY codigo"
        ' Depends on the previous query, because @Moneda is SysMoneda; with no base currency the
        ' parameter is an empty string, no row matches and SysDecimalesI keeps its old value.
        cmdTmp.CommandText = TxtSQL
        cmdTmp.Parameters.Clear()
        cmdTmp.Parameters.AddWithValue("@Empresa", MyAudit.empresa & "")
        cmdTmp.Parameters.AddWithValue("@Moneda", SysMoneda & "")
        cmdTmp.Connection = oConexion
        cmdTmp.CommandTimeout = 0
        RdoP = cmdTmp.ExecuteReader
        If RdoP.Read = True Then
            SysDecimalesI = Sql2Vb(RdoP("Decim"), 20)
        End If
        RdoP.Close()

        'DECIMALES CANTIDADES
        TxtSQL = "SELECT VALOR1 FROM GEN_TABCOD WHERE EMPRESA = @Empresa AND TIPO = 'CONFIG.COMERCIAL' AND CODIGO = 'DECIMALES.CANTIDAD'"
        ' Quantity decimals come from a separate commercial configuration row; SysDecimalesC is
        ' left unchanged when that row is missing.
        cmdTmp.CommandText = TxtSQL
        cmdTmp.Parameters.Clear()
        cmdTmp.Parameters.AddWithValue("@Empresa", MyAudit.empresa & "")
        cmdTmp.Connection = oConexion
        cmdTmp.CommandTimeout = 0
        RdoP = cmdTmp.ExecuteReader
        If RdoP.Read = True Then
            SysDecimalesC = Sql2Vb(RdoP("VALOR1"), 3)
        End If
        RdoP.Close()

    End Sub

    ' Load all Reports existing into the Aplication.exe home
    ' folder with extension *.RPT
    Private Function LoadReportsFile() As Long
        ' Builds the folder path from the startup folder and the trimmed StrAplicacionExe, for
        ' example startup\reportes\APP\.
        Dim FileName As String
        Dim FileDir As String

        FileDir = Application.StartupPath & "\reportes\" & Trim(StrAplicacionExe) & "\"
        ' With the Directory attribute, Dir returns folders as well as files, so the "." and ".."
        ' entries are skipped below and only names ending in RPT, in any case, are kept.
        FileName = Dir(FileDir, FileAttribute.Directory)

        ReportsCount = 0
        Do While Len(FileName) <> 0
            If Not (FileName = ".") And Not (FileName = "..") Then
                If UCase(Right(FileName, 3)) = "RPT" Then
                    ' Grows the array by one slot only when the index passes the current upper
                    ' bound; the first 51 names fit in the initial indexes 0 to 50.
                    If ReportsCount > UBound(pReportsFile) Then ReDim Preserve pReportsFile(ReportsCount)
                    ' Stores the name without its last extension, so "Ventas.rpt" is stored as
                    ' "Ventas".
                    pReportsFile(ReportsCount) = Mid(FileName, 1, (InStrRev(FileName, ".", -1, CompareMethod.Binary) - 1))
                    ReportsCount = ReportsCount + 1
                End If
            End If
            ' A call to Dir with no arguments continues the same listing and returns an empty
            ' string when no entries remain, which ends the loop.
            FileName = Dir()
        Loop
    End Function


    ''' <summary>
    ''' Loads the named .rpt file from the same folder that LoadReportsFile scanned, reads its
    ''' report comments, and resets and then sets every EtiX pair from them before closing the
    ''' document.
    ''' </summary>
    Public Function Leer_Rpt(ByVal rname As String)
        Dim txtStr As String
        Dim Myrpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Myrpt.Load(Application.StartupPath & "\reportes\" & Trim(StrAplicacionExe) & "\" & rname & ".rpt")
        txtStr = Myrpt.SummaryInfo.ReportComments
        EtiProducto = False
        EtiCliente = False
        EtiProveedor = False
        EtiCentroCosto = False
        EtiVendedor = False
        EtiComprador = False 'Comprador / Analista
        EtiLocal = False
        ETizona = False
        EtiAnalisis = False
        EtiTipoDocto = True
        EtiPeriodo = False
        EtiClases = True
        EtiSistema = False
        EtiOrden = False
        EtiTInv = False
        EtiFechaEntrega = False

        ' From here on, runtime errors are ignored and execution continues with the next line; a
        ' failure while loading the report above is not covered by this.
        On Error Resume Next
        EtiClasesTxt = ""
        EtiProductoTxt = ""
        EtiClienteTxt = ""
        EtiProveedorTxt = ""
        EtiCentroCostoTxt = ""
        EtiVendedorTxt = ""
        EtiCompradorTxt = "" 'Comprador / Analista
        EtiLocalTxt = ""
        EtiZonaTxt = ""
        EtiAnalisisTxt = ""
        EtiTipoDoctoTxt = ""
        EtiPeriodoTxt = ""
        EtiClasesTxt = ""
        EtiSistemaTxt = ""
        EtiOrdenTxt = ""
        EtiTInvTxt = ""
        EtiFechaEntregaTxt = ""

        ' DETERMINAR QUE ETIQUETAS SE VAN DEFINIDAS Y ASIGNACION DE VALOR
        EtiProductoTxt = GetTextElementIi(LCase(txtStr), LCase("EtiProducto"))
        ' Both the comments and the key are lowercased, so the stored texts come back in
        ' lowercase, for example "cliente" from EtiCliente=Cliente.
        EtiProducto = IIf(EtiProductoTxt <> "", True, False)
        EtiClienteTxt = GetTextElementIi(LCase(txtStr), LCase("EtiCliente"))
        EtiCliente = IIf(EtiClienteTxt <> "", True, False)
        EtiProveedorTxt = GetTextElementIi(LCase(txtStr), LCase("EtiProveedor"))
        EtiProveedor = IIf(EtiProveedorTxt <> "", True, False)
        EtiCentroCostoTxt = GetTextElementIi(LCase(txtStr), LCase("EtiCentroCosto"))
        EtiCentroCosto = IIf(EtiCentroCostoTxt <> "", True, False)
        EtiVendedorTxt = GetTextElementIi(LCase(txtStr), LCase("EtiVendedor"))
        EtiVendedor = IIf(EtiVendedorTxt <> "", True, False)
        EtiCompradorTxt = GetTextElementIi(LCase(txtStr), LCase("EtiComprador"))
        EtiComprador = IIf(EtiCompradorTxt <> "", True, False) 'Comprador / Analista
        EtiLocalTxt = GetTextElementIi(LCase(txtStr), LCase("EtiLocal"))
        EtiLocal = IIf(EtiLocalTxt <> "", True, False)
        EtiZonaTxt = GetTextElementIi(LCase(txtStr), LCase("EtiZona"))
        ETizona = IIf(EtiZonaTxt <> "", True, False)
        EtiAnalisisTxt = GetTextElementIi(LCase(txtStr), LCase("EtiAnalisis"))
        EtiAnalisis = IIf(EtiAnalisisTxt <> "", True, False)
        EtiTipoDoctoTxt = GetTextElementIi(LCase(txtStr), LCase("EtiTipoDocto"))
        EtiTipoDocto = IIf(EtiTipoDoctoTxt <> "", True, False)
        EtiPeriodoTxt = GetTextElementIi(LCase(txtStr), LCase("EtiPeriodo"))
        EtiPeriodo = IIf(EtiPeriodoTxt <> "", True, False)
        EtiClasesTxt = GetTextElementIi(LCase(txtStr), LCase("EtiClases"))
        EtiClases = IIf(EtiClasesTxt <> "", True, False)
        EtiSistemaTxt = GetTextElementIi(LCase(txtStr), LCase("EtiSistema"))
        EtiSistema = IIf(EtiSistemaTxt <> "" And EtiSistemaTxt <> LCase("Todos"), True, False)

        EtiFechaEntregaTxt = GetTextElementIi(LCase(txtStr), LCase("EtiFechaEntrega"))
        EtiFechaEntrega = IIf(EtiFechaEntregaTxt <> "", True, False)

        ' EtiOrden is read only when at least one grouping label is active; otherwise it keeps the
        ' False and empty text set by the reset above.
        If EtiLocal Or _
          EtiCentroCosto Or _
          EtiVendedor Or _
          EtiComprador Or _
          EtiLocal Or _
          ETizona Or _
          EtiCliente Or _
          EtiProveedor _
            Then
            EtiOrdenTxt = GetTextElementIi(LCase(txtStr), LCase("EtiOrden"))
            EtiOrden = IIf(EtiOrdenTxt <> "", True, False)
        End If

        EtiTInvTxt = GetTextElementIi(LCase(txtStr), LCase("EtiTInv"))
        EtiTInv = IIf(EtiTInvTxt <> "", True, False)

        ' Closes and disposes the report document, because the document is only needed to read its
        ' comments.
        Myrpt.Close()
        Myrpt.Dispose()

    End Function

    ''' <summary>
    ''' Returns a string array of option labels for the given column; the leading commas make index
    ''' 0 blank, so real options start at index 1.
    ''' </summary>
    Public Function ListValue(ByVal Column As fhc_Columns)
        Dim Sp() As String

        Select Case Column
            Case fhc_Columns.fhc_CondicionB
                Sp = Split(",Igual que,No igual que,Mayor que,Mayor o Igual que,Menor,Menor o Igual que,Que contenga a", ",")
            Case fhc_Columns.fhc_CondicionA
                Sp = Split(",Igual que,No igual que,Mayor que,Mayor o Igual que,Menor,Menor o Igual que,Que contenga a", ",")
            Case fhc_Columns.fhc_ConceptoB
                Sp = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia", ",")
            Case fhc_Columns.fhc_ConceptoA
                Sp = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia", ",")
            Case fhc_Columns.fhc_Vigencia
                ' Two leading commas leave indexes 0 and 1 blank, so "Vigente" is at index 2 and
                ' "No Vigente" at index 3.
                Sp = Split(",,Vigente,No Vigente", ",")
            Case Else
                ' Every other column gets a one-element array whose only entry is Nothing.
                ReDim Sp(0)
        End Select


        ListValue = Sp

    End Function

    ''' <summary>
    ''' Finds Key= that comes right after a semicolon or at the start of StrKeys, and returns the
    ''' text from the equal sign up to the next semicolon or the end of the string.
    ''' </summary>
    Public Function GetTextElementIi(ByVal StrKeys As String, ByVal Key As String) As String
        ' Input: StrKeys -> a string formated with smicolons as separator -> Key1=... ;Key2=...;
        '        Key     -> The name of any element into StrKeys

        ' Returns: The value of the element needed
        '          if not exists returns the value ""
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim i As Integer

        ' Putting a semicolon before the string and the pattern lets the first key match, while
        ' the equal sign stops "eticliente" from matching "eticlientes="; subtracting 1 turns the
        ' position into the offset of the key in StrKeys, or -1 when it is not found.
        i = InStr(1, ";" & StrKeys, ";" & Key & "=", CompareMethod.Text) - 1
        If i < 0 Then
            GetTextElementIi = ""
        Else
            ' Skips the key, its equal sign and the semicolon; for "a=1;b=22" and key "b", i is 4,
            ' so iStart is 7, the first "2".
            iStart = i + Len(Key) + 2
            iEnd = InStr(iStart, StrKeys, ";", CompareMethod.Binary)
            ' Without a closing semicolon the value runs to the end, so the example above returns
            ' "22".
            If iEnd = 0 Then iEnd = Len(StrKeys) + 1
            GetTextElementIi = Mid(StrKeys, iStart, iEnd - iStart)
            ' A key that is present with an empty value returns "+", so callers that test for a
            ' non-empty text still treat the key as present.
            If GetTextElementIi = "" Then GetTextElementIi = "+"
        End If

    End Function

End Class
