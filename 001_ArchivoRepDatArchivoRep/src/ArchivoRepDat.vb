' Reads report settings and transaction data from a SQL Server company database and writes
' pipe-delimited text files: a DAOT file of counterparties whose total for the period reaches a
' threshold, and an inventory movement file with running balances. The constructor copies the
' connection settings into an ArchivoRepBE entity. Initialize_AuxArchivoDat then loads the server
' date, the currencies and the configuration, and the UI callbacks Control_LostFocus, Check_Value,
' SetPath and ListValue fill the entity's filters. Each file takes two calls: GenerarArchivoDAOT
' or GenerarArchivoCSV runs the query and leaves the shared reader oDataReaderArch on its first
' row, and GenerarArchivoExpDAOT or GenerarArchivoCSVExp walks that reader and appends to the
' file. gFormato, set from the format combo, chooses between the DAOT_INGRESOS and DAOT_COSTOS
' rows of GEN_TABCOD used by the formula, UIT and column-definition methods, while RptFormulas and
' RptCols hold in memory what those methods load.
Imports System
Imports System.Data.SqlClient
Imports ArchivoRepBE.ArchivoRep

Public Class ArchivoRepDat


#Region "Structs"
''' <summary>
''' One row of the currency table: the code, the parity against the base currency, the decimals for
''' amounts and the decimals for prices. Initialize_AuxArchivoDat fills Tab_Moneda with these from
''' GEN_MONEDA rows, and Set_Moneda copies the decimals of one of them into the entity's format
''' fields.
''' </summary>
Public Structure TabMoneda_Type
    Dim Moneda As String
    Dim Paridad As Double
    Dim Decim As Integer
    Dim DecimPrecio As Integer
End Structure

#End Region
#Region "Enum"
''' <summary>
''' Column identifiers that ListValue switches on. fhc_Formato and fhc_SysMaxColumns share the value
''' 23, so a request for either one takes the fhc_SysMaxColumns branch and returns the list of
''' report formats. Values with no branch in ListValue get a one-element empty array.
''' </summary>
Public Enum fhc_Columns
    fhc_ProductoIni = 1
    fhc_ProductoFin = 2
    fhc_FechaIni = 3
    fhc_FechaFin = 4
    fhc_BodegaIni = 5
    fhc_BodegaFin = 6
    fhc_ProductosConMov = 7
    fhc_Timbrado = 8
    fhc_familiasub = 9
    fhc_Parametro = 10
    fhc_CondicionB = 11
    fhc_CondicionA = 12
    fhc_ConceptoB = 13
    fhc_ConceptoA = 14
    fhc_ValorA = 15
    fhc_ValorB = 16
    fhc_Logico = 17
    fhc_TipoProd = 18
    fhc_resumido = 19
    fhc_StockSaldo = 20
    fhc_BodegaConsignacion = 21
    fhc_TablasPeru = 22
    fhc_Formato = 23
    fhc_SysMaxColumns = 23
End Enum

''' <summary>
''' Positions of the fourteen output columns of the movement file, in the same order as the header
''' line that GenerarArchivoCSVExp writes, from the product code to the value balance.
''' </summary>
Public Enum fhc_ExcelColumns
    fhc_Producto = 1    'Columnas agregadas 1
    fhc_Glosa = 2
    fhc_TipoDocumento = 3
    fhc_Fecha = 4
    fhc_Bodega = 5
    fhc_NumeroDocumento = 6
    fhc_UnidadesEntrada = 7
    fhc_UnidadesSalida = 8
    fhc_UnidadesSaldo = 9
    fhc_PrecioUCompra = 10
    fhc_Costo = 11
    fhc_ValoresDebe = 12
    fhc_ValoresHaber = 13
    fhc_ValoresSaldo = 14
End Enum

'Fin variables EXCEL

#End Region
#Region "Variables privadas"
    ''' <summary>
    ''' Connection settings captured once by the constructor. Each method here that runs a query
    ''' builds its own SqlConnection from gStrConexion and uses gTimeOut as the command timeout.
    ''' gEmpresa replaces the $EMPRESA$ placeholder in many queries, alongside the copy held by the
    ''' entity.
    ''' </summary>
    Private gEmpresa As String
    Private gStrConexion As String
    Private gTimeOut As Integer
    Private gStrAplicacion As String
    Private gTipoBD As String
#End Region
#Region "Variables Publicas"
Public ProgramName As String

    'Variables para la Impresion de la hoja de costeo
    Public gPath As String

    'Declaraciones para usar en OKINT
    Public gFormato As String
    Public gFechaIni As Date
    Public gFechaFin As Date
    Public gBodegaIni As String
    Public gBodegaFin As String
    Public gBodegaCons As Boolean

    ''' <summary>
    ''' Formula list produced by Load_Formulas. Slot n holds the n-th formula name returned,
    ''' prefixed with '#' when it is already saved for the current report and suffixed with ' (+)'
    ''' or ' (-)' according to its factor. Load_Formulas re-dimensions it to 201 empty slots before
    ''' filling it, so entries from a previous call do not survive.
    ''' </summary>
    Public RptFormulas(200) As String  'Conjunto de formulas de los Informes DAOT con codigo de estructura
    Private RptCols(200, 19, 100, 4) As Object  'Array que almacena las definiciones de las columnas del reporte

    'Tablas de codigos utilizadas con doctos del PERU
    Public gTabla1_Peru As String
    Public gTabla2_Peru As String
    Public gTabla3_Peru As String
    Public gTabla4_Peru As String
    Public gTabla5_Peru As String
    Public gTabla6_Peru As String

    ''' <summary>
    ''' Currency table, used from index 1 upward; slot 0 is not filled. Initialize_AuxArchivoDat
    ''' sizes it to the number of GEN_MONEDA rows, or to one synthetic base-currency entry when
    ''' there are none. When there is no base currency either, it is sized to zero, and Set_Moneda
    ''' then finds nothing.
    ''' </summary>
    Public Tab_Moneda() As TabMoneda_Type  'Tabla de monedas con Paridad
    ''' <summary>
    ''' Untyped holder that Initialize_AuxArchivoDat re-dimensions to 21 slots. Slots 1-20 receive
    ''' the Valor1 rate of the CONFIG.IMPUESTO rows whose numeric code falls in that range.
    ''' </summary>
    Public Tab_ImptosTasa 'Tabla impuestos con tasa
    ''' <summary>
    ''' Period codes from CONFIG.PERIODO rows with Texto = 'S', added in code order under the key
    ''' 'K' plus the code. The generation methods read item 1 and take its first four characters as
    ''' the year and its last two as the month; an empty collection makes that read throw, which
    ''' their Catch reports. Initialize_AuxArchivoDat adds to it without clearing it, and
    ''' Collection.Add throws on a key that is already present.
    ''' </summary>
    Public Config_Periodos As New Collection 'Tabla con meses definidos como periodos en la configuracion general
    ''' <summary>
    ''' First month of the accounting year, from Valor1 of CONFIG.CONTAB/MESPERIODO; a zero or
    ''' missing value becomes 1. GenerarArchivoCSV compares FechaIni's month against it to pick the
    ''' year of FechaPeriodo.
    ''' </summary>
    Public MesInicioPeriodo As Integer  'Mes de inicio del periodo contable
    ''' <summary>
    ''' Upper date of the opening-balance part of the movement query. GenerarArchivoCSV computes it
    ''' from the latest opening and closing inventory documents; the cases are described there.
    ''' </summary>
    Public FechaIniA As Date

#End Region
#Region "Variables para lectura de datos"
''' <summary>
''' Reader shared between the two halves of each file generation. GenerarArchivoDAOT and
''' GenerarArchivoCSV leave it open on the first row when they return True, and the matching export
''' method starts from that row. ResValUIT, SaveValoresUIT, ColumnDefSave, ColumnDefLoad and
''' Initialize_AuxArchivoDat also assign it, so calling any of them between the two halves replaces
''' the reader the export expects.
''' </summary>
Private oDataReaderArch As SqlDataReader
''' <summary>
''' Last result of ResValUIT: Valor1 and Valor2 joined by '#'.
''' </summary>
Public sResValoresUIT As String

#End Region
#Region "Otras Variables"
''' <summary>
''' Business entity that carries the connection data, the configuration loaded by
''' Initialize_AuxArchivoDat and the filters set by the UI callbacks. The generation queries read
''' their filters from here.
''' </summary>
Private oArchivoRepBE As ArchivoRepBE.ArchivoRep.ArchivoRepBE

#End Region

#Region "Constructor"
''' <summary>
''' Only stores the settings and creates the entity; no connection is opened until a method runs a
''' query. Initialize_AuxArchivoDat compares TipoBD with 'SQLSERVER' to choose the server-date
''' function.
''' </summary>
Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer, ByVal StrAplicacion As String, ByVal TipoBD As String)
    gEmpresa = Empresa
    gStrConexion = StrConexion
    gTimeOut = QueryTimeOut
    gStrAplicacion = StrAplicacion
    gTipoBD = TipoBD

    oArchivoRepBE = New ArchivoRepBE.ArchivoRep.ArchivoRepBE()
    oArchivoRepBE.Empresa = gEmpresa
    oArchivoRepBE.StrConexion = gStrConexion
    oArchivoRepBE.TimeOut = gTimeOut
    oArchivoRepBE.StrAplicacion = gStrAplicacion
    oArchivoRepBE.TipoBD = gTipoBD
End Sub
#End Region

#Region "Initialize_AuxArchivoDat"
''' <summary>
''' Must run before the generation methods, which need Config_Periodos, MesInicioPeriodo, the
''' decimal settings and CosteoBodega. All queries share one command and one connection, and each
''' reader is closed before the next ExecuteReader because a connection allows only one open reader
''' by default. Missing base-currency setup is collected in MsgError and reported at the end, after
''' everything else has loaded, and the method then returns False; any exception shows its message
''' and also gives False.
''' </summary>
Public Function Initialize_AuxArchivoDat() As Boolean
    '---------------------------------------------------------------------------------------------------
    ' Descripcion : Inicializa variables globales para los informes DAOT de COMPRAS /VENTAS
    '
    ' Retorno    : True = OK / False = Error
    '---------------------------------------------------------------------------------------------------
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim SQL As String
    Dim DocumentosFormulas(20) As String 'DocumentosFormulas(20)
    Dim bEsKardex As Boolean
    Dim MsgError As String = ""
    Dim NoRecordset As Boolean = False
    Dim I As Integer
    Dim Contador As Integer
    Dim Existe As Boolean
    Dim sReporte As String
    Dim oDataReader As SqlDataReader
    Dim Codigo As String

    Try


        ' Picks the server-date function by database type; the same text is then selected FROM
        ' Dual in the next query.
        oArchivoRepBE.SysDateSql = IIf(oArchivoRepBE.TipoBD = "SQLSERVER", "GetDate()", "SysDate")
        cmd.CommandTimeout = gTimeOut
        cn.ConnectionString = gStrConexion
        cn.Open()
        cmd.Connection = cn

        'Carga fecha del servidor
        '------------------------
        SQL = "SELECT " & oArchivoRepBE.SysDateSql & " SysDate FROM Dual"
        cmd.CommandText = SQL
        oDataReader = cmd.ExecuteReader()
        If oDataReader.Read Then
            oArchivoRepBE.SysDate = Sql2Vb(oDataReader("SysDate"), 8)
        End If
        ' 01-01-1900 is the sentinel that the date handling here uses for an empty date. If the
        ' server value equals it, the user is warned and the PC clock is used instead.
        If oArchivoRepBE.SysDate = CDate("01-01-1900") Then
            MsgBox("No se pudo obtener fecha actual desde el servidor. Se asumirá la del PC", MsgBoxStyle.Exclamation, oArchivoRepBE.StrAplicacion)
            oArchivoRepBE.SysDate = Now
        End If
        oDataReader.Close()


        'Carga datos de la moneda base
        '-----------------------------
        SQL = "SELECT tc.Texto Moneda, tm.Valor3 DecimPrecio " & _
               "FROM gen_tabcod tc RIGHT JOIN gen_tabcod tm ON tm.codigo = tc.texto " & _
               "WHERE tc.empresa='$EMPRESA$' and tc.tipo='CONFIG.EMPRESA' and tc.codigo='MONEDA' and  " & _
               " tm.empresa='$EMPRESA$' and tm.tipo='GEN_MONEDA' "

        ' Joins the configured base-currency code (Texto of CONFIG.EMPRESA/MONEDA) to its
        ' GEN_MONEDA row to read that currency's price decimals. Only the first row is read.
        SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
        If oArchivoRepBE.TipoBD = "SQLSERVER" Then
            SQL = Replace(SQL, "(+)='", "='")
            SQL = Replace(SQL, "(+)=", "=*")
        End If
        cmd.CommandText = SQL
        oDataReader = cmd.ExecuteReader()
        ' No row means the base currency is not configured. The message is kept and the method
        ' carries on, so that it can report every problem together at the end.
        If Not oDataReader.Read Then
            MsgError = "- No está definida la moneda base en el sistema" & vbCrLf
        Else
            oArchivoRepBE.SysMoneda = Sql2Vb(oDataReader("Moneda"), 8)
            oArchivoRepBE.SysDecimalesBP = Sql2Vb(oDataReader("DecimPrecio"), 20)
        End If
        oDataReader.Close()


        'Tabla de monedas con paridades
        '------------------------------
        SQL = "SELECT Codigo, Valor1 Paridad, Valor2 Decim, Valor3 DecimPrecio" & _
               " FROM Gen_Tabcod" & _
               " WHERE tipo = 'GEN_MONEDA' and empresa = '$EMPRESA$'" & _
               " ORDER BY codigo"
        SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
        cmd.CommandText = SQL
        oDataReader = cmd.ExecuteReader()
        ' With no GEN_MONEDA rows, a one-entry table is built for the base currency with parity 1
        ' and zero decimals, so Set_Moneda can still succeed. Without a base currency the table is
        ' left with no usable entries.
        If Not oDataReader.Read Then
            If oArchivoRepBE.SysMoneda <> "" Then
                ReDim Tab_Moneda(1)
                Tab_Moneda(1).Moneda = oArchivoRepBE.SysMoneda
                Tab_Moneda(1).Decim = 0
                Tab_Moneda(1).DecimPrecio = 0
                Tab_Moneda(1).Paridad = 1
            Else
                ReDim Tab_Moneda(0)

            End If
        Else
            I = 0
            ReDim Tab_Moneda(50)
            Do While Not NoRecordset
                I = I + 1
                If I > UBound(Tab_Moneda) Then
                    ReDim Preserve Tab_Moneda(I + 50)
                End If
                Tab_Moneda(I).Moneda = Sql2Vb(oDataReader("Codigo"), 8)
                Tab_Moneda(I).Paridad = Sql2Vb(oDataReader("Paridad"), 5)
                Tab_Moneda(I).Decim = Sql2Vb(oDataReader("Decim"), 5)
                Tab_Moneda(I).DecimPrecio = Sql2Vb(oDataReader("DecimPrecio"), 5)
                ' The base currency's parity is forced to 1 whatever its stored Valor1, so the
                ' base currency converts at 1.
                If Tab_Moneda(I).Moneda = oArchivoRepBE.SysMoneda Then
                    Tab_Moneda(I).Paridad = 1
                End If
                If Not oDataReader.Read Then NoRecordset = True
            Loop
            ReDim Preserve Tab_Moneda(I)
            NoRecordset = False
        End If
        oDataReader.Close()


        'Se establecen los parametros para la moneda Local
        '-------------------------------------------------
        If Not Set_Moneda(oArchivoRepBE.SysMoneda) Then
            MsgError = MsgError & "- Moneda base del sistema (" & oArchivoRepBE.SysMoneda & ") no definida o no existe en tabla de monedas"
        End If
        ' The base-currency (B) settings are copied from what Set_Moneda has just set (I), so
        ' these lines must follow that call. They also replace the SysDecimalesBP read earlier
        ' with the DecimPrecio from the currency table.
        oArchivoRepBE.SysFormatNumB = oArchivoRepBE.SysFormatNumI
        oArchivoRepBE.SysDecimalesB = oArchivoRepBE.SysDecimalesI
        oArchivoRepBE.SysDecimalesBP = oArchivoRepBE.SysDecimalesIP

        'Se obtienen los impuestos y sus tasas
        '----------------------------------------
        ReDim Tab_ImptosTasa(20)


        'Carga constantes de parametros de configuracion
        '------------------------------------------------------------------------------------
        SQL = "SELECT Tipo, Codigo, Valor1, Valor2, Texto" & _
              " FROM Gen_Tabcod" & _
              " WHERE empresa='$EMPRESA$' and (" & _
                 "   (tipo='CONFIG.COMERCIAL' and codigo in ('MONEDA.CODIGO', 'DECIMALES.CANTIDAD', 'AJUSTE.MAX') ) or " & _
                 "(tipo='CONFIG.IMPUESTO') or " & _
                 "(tipo='CONFIG.PERIODO' and Texto = 'S') or " & _
                 "(tipo='CONFIG.CONTAB' and CODIGO='MESPERIODO') )" & _
              " ORDER BY 1,2 "
        SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
        ' Rows come sorted by Tipo and Codigo. The CONFIG.COMERCIAL branch runs after Set_Moneda,
        ' so a MONEDA.CODIGO row changes SysMoneda but not the decimals and formats already
        ' derived from the earlier code.
        cmd.CommandText = SQL
        oDataReader = cmd.ExecuteReader()
        Do While oDataReader.Read
            Codigo = Sql2Vb(oDataReader("Codigo"), 8)
            Select Case oDataReader("Tipo")
                Case Is = "CONFIG.COMERCIAL"
                    Select Case Codigo
                        Case Is = "DECIMALES.CANTIDAD"
                            oArchivoRepBE.SysDecimalesC = Sql2Vb(oDataReader("Valor1"), 20)
                        Case Is = "MONEDA.CODIGO"
                            oArchivoRepBE.SysMoneda = Sql2Vb(oDataReader("Texto"), 8)
                        Case Is = "AJUSTE.MAX"
                            ' AJUSTE.MAX is read from Valor2, not Valor1, and truncated toward
                            ' minus infinity by Int, so 3.7 gives 3 and -3.2 gives -4.
                            oArchivoRepBE.SysAjusteMax = Int(Sql2Vb(oDataReader("Valor2"), 5))
                    End Select
                Case Is = "CONFIG.IMPUESTO"
                    ' Val reads the leading number of the code. Non-numeric codes give 0 and are
                    ' skipped, as are codes above 20, so only tax codes 1-20 are stored.
                    I = Val(Codigo)
                    If I > 0 And I <= 20 Then
                        DocumentosFormulas(I) = Sql2Vb(oDataReader("Texto"), 8)
                        Tab_ImptosTasa(I) = Sql2Vb(oDataReader("Valor1"), 5)
                    End If
                Case Is = "CONFIG.PERIODO"
                    ' Because rows are ordered by code, item 1 of Config_Periodos is the lowest
                    ' period code marked 'S', which the generation methods use as the default
                    ' start period.
                    Config_Periodos.Add(Codigo, "K" & Codigo)
                Case Is = "CONFIG.CONTAB"
                    MesInicioPeriodo = Sql2Vb(oDataReader("Valor1"), 3)
                    If MesInicioPeriodo = 0 Then
                        MesInicioPeriodo = 1
                    End If

            End Select


        Loop
        ' Once this loop is done SysDecimalesC is known, and the quantity format is built from it:
        ' 2 gives '#,##0.00', while 0 or a negative count gives '#,##0'.
        oDataReader.Close()


        'Carga formatos para campos numericos
        '------------------------------------
        oArchivoRepBE.SysFormatNumC = "#,##0" & IIf(oArchivoRepBE.SysDecimalesC <= 0, "", "." & StrDup(oArchivoRepBE.SysDecimalesC, "0"))


        '=================================================================================================================================================
        'se verifica si existe el tipo de documento necesario para la información de la DAOT
        '==================================================================================================================================================
        SQL = "select* from GEN_TABCOD where empresa= '$EMPRESA$' and codigo='GEN_TIPDOCFOR' "
        ' Makes sure the header row of GEN_TIPDOCFOR exists. The check matches on the code only,
        ' whatever its Tipo, and the insert creates the row with Tipo '*'. The generation and
        ' formula queries later join GEN_TIPDOCFOR rows whose DESCRIPCION is a document type and
        ' whose TEXTO2 is the report type.
        SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
        cmd.CommandText = SQL
        oDataReaderArch = cmd.ExecuteReader
        If oDataReaderArch.Read Then
            Existe = True
        End If
        oDataReaderArch.Close()
        If Not Existe Then
            SQL = "insert GEN_TABCOD (EMPRESA,TIPO,CODIGO,NEMOTECNICO,DESCRIPCION)values('$EMPRESA$','*','GEN_TIPDOCFOR','GEN_TIPDOCFOR','Tipos de Documentos DAOT')"
            SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()
        End If

        ' CosteoBodega is taken from the first column (TEXTO) of the CONFIG.COMERCIAL/COSTEOBODEGA
        ' row; without a row it keeps its previous value. GenerarArchivoCSV compares it with 'S'
        ' and also embeds it quoted in the movement query.
        SQL = "SELECT TEXTO AS 'COSTEOBODEGA',* FROM GEN_TABCOD WHERE empresa ='$EMPRESA$' AND TIPO = 'CONFIG.COMERCIAL' AND CODIGO = 'COSTEOBODEGA'  "
        SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
        cmd.CommandText = SQL
        oDataReader = cmd.ExecuteReader
        If oDataReader.Read Then
            oArchivoRepBE.CosteoBodega = CStr(oDataReader(0))
        End If
        oDataReader.Close()

        ' Configuration problems end the method here with False, after the message has listed
        ' every one found.
        If MsgError <> "" Then
            MsgBox("No existe definición de parámetros." & vbCrLf & _
                    "Revise la siguiente configuración." & vbCrLf & vbCrLf & MsgError, MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
            Return False
        End If
        cmd.Dispose()


        Return (True)

    Catch ex As Exception
        ' Any database or conversion error is shown to the user and reported as False; the caller
        ' gets no exception.
        MsgBox(ex.Message)
        Return (False)
    End Try
End Function
#End Region

#Region "ListValue"
''' <summary>
''' Returns the choice list for one filter column as a string array. Fixed lists start with a comma,
''' so Split yields an empty first element that acts as a blank choice: Split(",Si,No", ",") gives
''' {"", "Si", "No"}. The fhc_TablasPeru branch instead fills the entity's Tabla1_Peru to
''' Tabla6_Peru, reports the missing ones through TablasResult and returns Nothing.
''' </summary>
Public Function ListValue(ByVal Column As Integer, Optional ByRef TablasResult As String = "") As Object
    '-------------------------------------------------------------------------------------
    ' Descripcion : Carga y devuelve Array de valores validos para una columna en especial
    '-------------------------------------------------------------------------------------
    Dim VbArray As Object = Nothing
    Dim dataReaderList As SqlDataReader
    Dim SQL As String = ""
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim enArreglo As String = ""

    ' Any exception falls into the empty Catch, so the caller receives Nothing instead of an
    ' error.
    Try
        cmd.CommandTimeout = gTimeOut
        cn.ConnectionString = gStrConexion
        cn.Open()
        cmd.Connection = cn

        Select Case Column
            Case Is = fhc_Columns.fhc_SysMaxColumns
                VbArray = Split(",Informe Costos (DAOT),Informe Ingresos (DAOT),Libro Mayor Auxiliar", ",")
            Case Is = fhc_Columns.fhc_BodegaIni, fhc_Columns.fhc_BodegaFin

                'carga las bodegas
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' $BODCONSIGNACION$ and tipo in (select texto from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'CONFIG.TABDOC' and codigo = 'BODEGA') order by codigo"
                ' Consignment warehouses (texto2 = 'S') are left out unless BodegaCons was set
                ' through Check_Value. The name of the warehouse table is read from
                ' CONFIG.TABDOC/BODEGA.
                SQL = Replace(SQL, "$BODCONSIGNACION$", IIf(oArchivoRepBE.BodegaCons = True, "", "and coalesce(texto2,'') <> 'S'"))
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)

                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader
                ' The list starts as ',' and each code adds ',' plus itself. Codes B1 and B2
                ' therefore give ',,B1,B2', and Split returns {'', '', 'B1', 'B2'}: two blank
                ' entries before the codes.
                enArreglo = ","
                Do While dataReaderList.Read
                    enArreglo = enArreglo & "," & Sql2Vb(dataReaderList("codigo"), 8)
                Loop
                dataReaderList.Close()
                cmd.Dispose()
                VbArray = Split(enArreglo, ",")
                ' Reloading the warehouse list clears the chosen range, which also makes the
                ' concept lists below drop the Ubicacion option.
                oArchivoRepBE.BodegaIni = ""
                oArchivoRepBE.BodegaFin = ""

            Case Is = fhc_Columns.fhc_CondicionB
                VbArray = Split(",Igual que,No igual que,Mayor que,Mayor o Igual que,Menor,Menor o Igual que,Que contenga a", ",")
            Case Is = fhc_Columns.fhc_CondicionA
                VbArray = Split(",Igual que,No igual que,Mayor que,Mayor o Igual que,Menor,Menor o Igual que,Que contenga a", ",")
            Case Is = fhc_Columns.fhc_ConceptoB
                ' Ubicacion is offered only when a single warehouse is chosen, that is, when start
                ' and end are equal and non-empty.
                If oArchivoRepBE.BodegaIni = oArchivoRepBE.BodegaFin And oArchivoRepBE.BodegaIni <> "" And oArchivoRepBE.BodegaFin <> "" Then
                    VbArray = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia,TipoProducto,Serie,Ubicacion", ",")
                Else
                    VbArray = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia,TipoProducto,Serie", ",")
                End If
            Case Is = fhc_Columns.fhc_ConceptoA
                If oArchivoRepBE.BodegaIni = oArchivoRepBE.BodegaFin And oArchivoRepBE.BodegaIni <> "" And oArchivoRepBE.BodegaFin <> "" Then
                    VbArray = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia,TipoProducto,Serie,Ubicacion", ",")
                Else
                    VbArray = Split(",(Ninguno),Familia,SubFamilia,Tipo,SubTipo,Procedencia,TipoProducto,Serie", ",")
                End If

            Case Is = fhc_Columns.fhc_TipoProd
                VbArray = Split(",(Existencia)", " ")
            Case Is = fhc_Columns.fhc_StockSaldo
                VbArray = Split(",Si,No", ",")

            ' Each lookup finds the document or product column linked to a code table through
            ' CONFIG.TABDOC; when several rows match, the last one read is kept, and an unmatched
            ' lookup leaves the entity's value unchanged. GenerarArchivoDAOT uses Tabla5_Peru and
            ' Tabla6_Peru as column names, and GenerarArchivoCSV adds Tabla1 to Tabla4 as extra
            ' columns.
            Case Is = fhc_Columns.fhc_TablasPeru
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_TIPODOCTOSUNAT' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla1_Peru = Trim(dataReaderList("Codigo"))
                Loop
                dataReaderList.Close()
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_UNIDADPERU' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla2_Peru = Trim(dataReaderList("Codigo"))
                Loop
                dataReaderList.Close()
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_TIPOEXISTENCIA' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla3_Peru = Trim(dataReaderList("Codigo"))
                Loop
                dataReaderList.Close()
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_TIPOOPERACION' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla4_Peru = Trim(dataReaderList("Codigo"))
                Loop
                dataReaderList.Close()
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_TIPOIDENTIDAD' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla5_Peru = Trim(dataReaderList("Codigo"))
                Loop
                If oArchivoRepBE.Tabla5_Peru = "" Then
                    ' TablasResult is ByRef. It is overwritten here and then extended for
                    ' GEN_TIPOPERSONA, so the caller gets one line per missing table, or keeps
                    ' what it passed in when both tables are found.
                    TablasResult = vbCrLf & "** Debe asociar tabla ''GEN_TIPOIDENTIDAD'' a algún Análisis de Cta.cte."
                End If

                dataReaderList.Close()
                SQL = "select codigo from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'config.tabdoc' and texto = 'GEN_TIPOPERSONA' and codigo<>''"
                SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
                cmd.CommandText = SQL
                dataReaderList = cmd.ExecuteReader()
                Do While dataReaderList.Read
                    oArchivoRepBE.Tabla6_Peru = Trim(dataReaderList("Codigo"))
                Loop
                dataReaderList.Close()
                If oArchivoRepBE.Tabla6_Peru = "" Then
                    TablasResult = TablasResult & vbCrLf & "** Debe asociar tabla ''GEN_TIPOPERSONA'' a algún Análisis de Cta.cte."
                End If
                cmd.Dispose()


            ' Columns without a list get a one-element array holding Nothing.
            Case Else
                VbArray = New String(0) {}

        End Select
        Return (VbArray)

    Catch ex As Exception

    End Try
End Function
#End Region

#Region "Control_LostFocus"
''' <summary>
''' Copies the value of the named form control into the matching entity field and returns that field
''' read back, so the form shows what the entity holds; date controls are first reduced to their
''' short-date text. cboFormato also sets gFormato, which picks DAOT_INGRESOS or DAOT_COSTOS in the
''' formula and configuration methods. cboFormato and any unknown control name return the value as
''' passed.
''' </summary>
Public Function Control_LostFocus(ByVal control As String, ByVal value As Object) As Object
    '-------------------------------------------------------------------------------
    ' Descripcion :accction en evento LostFocus del control
    '-------------------------------------------------------------------------------
    Dim Aux As Object = ""
    Select Case control

        Case Is = "cboFormato"
            Me.oArchivoRepBE.Formato = value
            gFormato = Me.oArchivoRepBE.Formato
            'Proceso de carga de Variables del frmconfigrep
        Case Is = "txtProductoIni"
            Me.oArchivoRepBE.ProductoIni = value
            value = Me.oArchivoRepBE.ProductoIni
        Case Is = "txtProductoFin"
            Me.oArchivoRepBE.ProductoFin = value
            value = Me.oArchivoRepBE.ProductoFin
        Case Is = "dtpFechaIni"
            Me.oArchivoRepBE.FechaIni = FormatDateTime(value, DateFormat.ShortDate)
            value = Me.oArchivoRepBE.FechaIni
        Case Is = "dtpFechaFin"
            Me.oArchivoRepBE.FechaFin = FormatDateTime(value, DateFormat.ShortDate)
            value = Me.oArchivoRepBE.FechaFin
        Case Is = "cboBodegaIni"
            Me.oArchivoRepBE.BodegaIni = value
            value = Me.oArchivoRepBE.BodegaIni
        Case Is = "cboBodegaFin"
            Me.oArchivoRepBE.BodegaFin = value
            value = Me.oArchivoRepBE.BodegaFin


    End Select
    Return value
End Function

#End Region

#Region "Check_Value"
''' <summary>
''' Stores a check-box state in the entity by control name. BodegaCons lets consignment warehouses
''' into ListValue and GenerarArchivoCSV, and ProdMovto makes GenerarArchivoCSV keep only products
''' with movement in the report range. Unknown names change nothing.
''' </summary>
Public Function Check_Value(ByVal Chk As String, ByVal Value As Boolean) As Boolean
    Select Case Chk
        Case Is = "chkBodegaCons"
            Me.oArchivoRepBE.BodegaCons = Value
        Case Is = "chkProdStock"
            Me.oArchivoRepBE.ProdStock = Value
        Case Is = "chkProdMovto"    'Ahora es resumen por bodega
            Me.oArchivoRepBE.ProdMovto = Value

    End Select
End Function
#End Region

#Region "SetPath"
''' <summary>
''' Copies the public gPath into the entity. The export methods write to Path plus a backslash plus
''' the file name, so gPath must be set, and this method called, before them.
''' </summary>
Public Function SetPath() As Boolean
    Me.oArchivoRepBE.Path = gPath
    Return True
End Function
#End Region

#Region "Archivos de texto para los Informes de la DAOT en Compras / Ventas"

''' <summary>
''' First half of the DAOT file: selects the counterparties whose total for the period reaches
''' Cantidad times Monto and, on True, leaves oDataReaderArch on the first of them for
''' GenerarArchivoExpDAOT. It requires Initialize_AuxArchivoDat for Config_Periodos, and
''' ListValue(fhc_TablasPeru) for the configured person and identity columns; without the latter,
''' ANALISISCTACTE3 and ANALISISCTACTE1 are used. It returns False when there are no formulas, no
''' rows or an error.
''' </summary>
Public Function GenerarArchivoDAOT(ByVal Monto As Double, ByVal Cantidad As Long) As Boolean

    Dim SQL As String
    Dim Documentos As String
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim bOk As Boolean
    Dim TipoInforme As String = ""
    Dim strSerie As String = ""
    Dim SqlOrderBy As String = ""
    Dim Dia As String = ""
    Dim IdxDocumento As Integer
    Dim NoRecordset As Boolean
    Dim MsgError As String = ""
    Dim Nombre As String
    Dim Aux_UIT As String
    Dim dataReaderDocs As SqlDataReader

    Try

        Dim Periodo As String
        Dim Cont As Integer = 1


        ' Item 1 is the lowest active period code; an empty collection throws here and ends in the
        ' Catch with False.
        Periodo = Config_Periodos.Item(1)
        bOk = False


        ' InStr must be above 1, so 'Costos' has to appear after the first character: 'Informe
        ' Costos (DAOT)' gives 9 and a cost report. Any format without it is treated as income.
        If InStr(Me.oArchivoRepBE.Formato, "Costos") > 1 Then
            TipoInforme = "Costos"


        Else
            TipoInforme = "Ingresos"
        End If


        ' Date defaults: with only an end date, the start becomes that end date; with neither, the
        ' start becomes the first day of the month of period item 1, written by Vb2Sql as
        ' MM/dd/yyyy.
        If Me.oArchivoRepBE.FechaIni = "01-01-1900" And Me.oArchivoRepBE.FechaFin <> "01-01-1900" Then
            bOk = True
            Me.oArchivoRepBE.FechaIni = Me.oArchivoRepBE.FechaFin
        End If
        If Me.oArchivoRepBE.FechaIni = "01-01-1900" Then
            Me.oArchivoRepBE.FechaIni = Vb2Sql(DateSerial(Val(Left(Periodo, 4)), Val(Right(Periodo, 2)), 1), 7)
        End If

        cmd.CommandTimeout = gTimeOut
        cn.ConnectionString = gStrConexion
        cn.Open()
        cmd.Connection = cn

        ' The formula set depends on gFormato matching the income format text exactly, while
        ' TipoInforme above depends on the entity's Formato. Both are set from cboFormato in
        ' Control_LostFocus, and GetReportIdx also sets gFormato.
        If gFormato = "Informe Ingresos (DAOT)" Then
            SqlOrderBy = "DAOT_INGRESOS"
        Else
            SqlOrderBy = "DAOT_COSTOS"
        End If

        'se busca todos los documentos asociados a formulas para los informes DAOT model respectivo.
        '=============================================================================================
        SQL = "select codigo from GEN_TABCOD where empresa= '$EMPRESA$' and tipo='$TIPO$' order by codigo "
        ' Reads the formula names that ColumnDefSave saved under the report type.
        SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
        SQL = Replace(SQL, "$TIPO$", SqlOrderBy)
        SQL = Replace(SQL, "\", vbCrLf)
        cmd.CommandText = SQL
        dataReaderDocs = cmd.ExecuteReader
        If IsNothing(dataReaderDocs) Then
            MsgBox("No existen documentos asociados a las fórmulas.", MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
            dataReaderDocs.Close()
            cmd.Dispose()
            Exit Function
        End If
        ' With no saved formulas the method ends with its default False.
        If Not dataReaderDocs.HasRows Then
            MsgBox("No existen documentos asociados a las fórmulas.", MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
            dataReaderDocs.Close()
            cmd.Dispose()
            Exit Function
        End If

        ' Each formula code becomes a parameter @DOCTO0, @DOCTO1, ... on this same command, and
        ' their names are joined with commas for the IN list: three codes give
        ' '@DOCTO0,@DOCTO1,@DOCTO2'. The final query must run on this command so that the
        ' parameters are still attached.
        IdxDocumento = -1
        Do Until dataReaderDocs.Read = False
            IdxDocumento = IdxDocumento + 1
            Dim NombreParametro As String = "@DOCTO" & IdxDocumento
            cmd.Parameters.AddWithValue(NombreParametro, CStr(Sql2Vb(dataReaderDocs("codigo"), 8)))
            If Documentos = "" Then
                Documentos = NombreParametro
            Else
                Documentos = Documentos & "," & NombreParametro
            End If
        Loop
        dataReaderDocs.Close()


        SQL = ""
        ' The query is written with backslashes as line-break markers, which are replaced by CR LF
        ' below. Many fragments rely on that break to separate their last word from the first word
        ' of the next fragment, as with 'DOCUMENTO.Numero' and 'FROM'. The inner query yields one
        ' distinct row per document value line, and the outer one sums them per declared party.
        SQL = " SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED \"
        SQL &= " SELECT TipoDoctoDeclarante, NumDoctoDeclarante, AñoEmisión, TipoPersonaDeclarado, TipoDoctoDeclarado, NumDoctoDeclarado, Sum(MontoTotal) MontoTotal, \"
        SQL &= "  ApPaternoDeclarado, ApMaternoDeclarado, PriNombreDeclarado, SegNombreDeclarado, RazonSocial"
        SQL &= "\FROM ("
        SQL &= " Select distinct 6 'TipoDoctoDeclarante', GT1.TEXTO 'NumDoctoDeclarante', Year (DOCUMENTO.Fecha) 'AñoEmisión', \"
        SQL &= " CTACTE.$TIPOPERSONA$ 'TipoPersonaDeclarado', CTACTE.$TIPOIDENTIDAD$ 'TipoDoctoDeclarado', CTACTE.CODLEGAL 'NumDoctoDeclarado',\"
        SQL &= "  /*SUM(ROUND(DOCUMENTOV.MONTO * DOCUMENTO.FACTORMONTO, 0) * $FACTORMONTO$) 'MontoTotal',\"
        ' Annulled documents (Vigencia 'A') count as 0. The line amount is multiplied by the
        ' document type's factor and by $FACTORMONTO$, which is -1 for cost reports: a purchase
        ' line of 100 with type factor -1 gives 100 * -1 * -1 = 100.
        SQL &= "*/ (Case When DOCUMENTO.Vigencia <> 'A' Then DOCUMENTOv.monto Else 0 End * TIPODOCUMENTO.factormonto * $FACTORMONTO$) as 'MontoTotal',\"
        ' Surname and given-name columns are filled only for person type '01', and RazonSocial is
        ' then the four name parts joined by spaces. For other types those columns are blank and
        ' RazonSocial comes from the account.
        SQL &= "CASE WHEN COALESCE(CTACTE.$TIPOPERSONA$,'')='01' THEN GT2.TEXTO2 ELSE '' END 'ApPaternoDeclarado', \"
        SQL &= "CASE WHEN COALESCE(CTACTE.$TIPOPERSONA$,'')='01' THEN GT2.TEXTO3 ELSE '' END 'ApMaternoDeclarado', \"
        SQL &= "CASE WHEN COALESCE(CTACTE.$TIPOPERSONA$,'')='01' THEN GT2.TEXTO4 ELSE '' END 'PriNombreDeclarado', \"
        SQL &= "CASE WHEN COALESCE(CTACTE.$TIPOPERSONA$,'')='01' THEN GT2.TEXTO5 ELSE '' END 'SegNombreDeclarado', \"
        SQL &= "CASE WHEN COALESCE(CTACTE.$TIPOPERSONA$,'')<>'01' THEN CTACTE.RAZONSOCIAL ELSE GT2.TEXTO2+ ' '+ GT2.TEXTO3+ ' '+GT2.TEXTO4+ ' '+GT2.TEXTO5 END 'RazonSocial' ,DOCUMENTO.TipoDocto,DOCUMENTO.Numero\"
        SQL &= "FROM DOCUMENTO LEFT JOIN CTACTE ON CTACTE.EMPRESA=DOCUMENTO.EMPRESA AND CTACTE.CTACTE=DOCUMENTO.IDCTACTE \"
        SQL &= "LEFT JOIN GEN_TABCOD GT2 ON GT2.EMPRESA=DOCUMENTO.EMPRESA AND GT2.CODIGO=DOCUMENTO.IDCTACTE AND GT2.TIPO='$TIPO_GTC$' \"
        SQL &= "INNER JOIN DOCUMENTOV ON DOCUMENTOV.EMPRESA=DOCUMENTO.EMPRESA AND DOCUMENTOV.TIPODOCTO = DOCUMENTO.TIPODOCTO AND DOCUMENTOV.CORRELATIVO=DOCUMENTO.CORRELATIVO \"
        SQL &= "INNER JOIN TIPODOCUMENTO ON TIPODOCUMENTO.EMPRESA=DOCUMENTO.EMPRESA AND TIPODOCUMENTO.TIPODOCTO = DOCUMENTO.TIPODOCTO \"
        SQL &= "INNER JOIN GEN_TABCOD GT1 ON GT1.TIPO='CONFIG.EMPRESA' AND GT1.CODIGO='CODLEGAL' AND GT1.EMPRESA = DOCUMENTO.EMPRESA \"
        ' Only document types linked in GEN_TIPDOCFOR to this report (TEXTO2 = DAOT_INGRESOS or
        ' DAOT_COSTOS) take part.
        SQL &= "INNER JOIN GEN_TABCOD GT3 ON GT3.EMPRESA = DOCUMENTO.Empresa and gt3.tipo='GEN_TIPDOCFOR' AND GT3.DESCRIPCION =DOCUMENTO.TipoDocto  AND GT3.TEXTO2 ='$TIPORP$' \"

        SQL &= "WHERE DOCUMENTO.EMPRESA='$EMPRESA$'"
        SQL &= " /*AND DOCUMENTO.VIGENCIA='S'*/ AND DOCUMENTO.APROBACION='S' and TipoDocumento.factormonto <> 0 \"
        SQL &= "AND DOCUMENTO.FECHA BETWEEN '$FECHAINI$' AND '$FECHAFIN$' \"
        ' Warehouse bounds are added only when set; the values themselves are substituted later.
        SQL &= IIf(Me.oArchivoRepBE.BodegaIni <> "", "AND DOCUMENTO.BODEGA>='$BODEGAINI$' \", "")
        SQL &= IIf(Me.oArchivoRepBE.BodegaFin <> "", "AND DOCUMENTO.BODEGA<='$BODEGAFIN$' \", "")
        SQL &= " AND UPPER(DOCUMENTOV.NOMBRE) IN ($DOCTOSFORMULA$) \"
        SQL &= "AND TIPODOCUMENTO.SISTEMA='$SISTEMA$' " 'Ventas o Compras
        ' Counterparties are limited to the report's account type and to ANALISISCTACTE2 values
        ' '01' or '02'.
        SQL &= " AND CTACTE.TIPOCTACTE='$TIPOCTACTE$' AND (CTACTE.ANALISISCTACTE2 ='01' OR CTACTE.ANALISISCTACTE2 ='02') \"
        SQL &= "/*GROUP BY GT1.TEXTO,DOCUMENTO.PERIODOLIBRO,CTACTE.ANALISISCTACTE3,CTACTE.ANALISISCTACTE1,CTACTE.CODLEGAL, \"
        SQL &= "GT2.TEXTO2, GT2.TEXTO3, GT2.TEXTO4, GT2.TEXTO5, CTACTE.RAZONSOCIAL*/) X \"
        SQL &= " GROUP BY TipoDoctoDeclarante, NumDoctoDeclarante, AñoEmisión, TipoPersonaDeclarado, TipoDoctoDeclarado, NumDoctoDeclarado, \"
        SQL &= "ApPaternoDeclarado, ApMaternoDeclarado, PriNombreDeclarado, SegNombreDeclarado, RazonSocial "
        ' Threshold on the summed amount: Cantidad 2 and Monto 3600 keep the parties whose total
        ' is at least 7200. Both numbers are concatenated into the statement as text.
        SQL &= "HAVING Sum(MontoTotal)>=(" & Cantidad & "*" & Monto & ")"
        ' Breaks are restored before the placeholders are filled, so backslashes inside
        ' substituted values stay as they are.
        SQL = Replace(SQL, "\", vbCrLf)

        SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
        ' The person-type and identity-document columns fall back to ANALISISCTACTE3 and
        ' ANALISISCTACTE1 when ListValue(fhc_TablasPeru) has not found a configured column.
        SQL = Replace(SQL, "$TIPOPERSONA$", IIf(Me.oArchivoRepBE.Tabla6_Peru = "", "ANALISISCTACTE3", Me.oArchivoRepBE.Tabla6_Peru))
        SQL = Replace(SQL, "$TIPOIDENTIDAD$", IIf(Me.oArchivoRepBE.Tabla5_Peru = "", "ANALISISCTACTE1", Me.oArchivoRepBE.Tabla5_Peru))

        ' A cost report reads purchases (system Compras) from suppliers with sign -1; an income
        ' report reads sales from clients with sign 1.
        SQL = Replace(SQL, "$FACTORMONTO$", IIf(TipoInforme = "Costos", "-1", "1"))
        SQL = Replace(SQL, "$SISTEMA$", IIf(TipoInforme = "Costos", "Compras", "Ventas"))
        SQL = Replace(SQL, "$TIPOCTACTE$", IIf(TipoInforme = "Costos", "PROVEEDOR", "CLIENTE"))
        SQL = Replace(SQL, "$TIPO_GTC$", IIf(TipoInforme = "Costos", "CON_PROVEE", "CON_CLIENT"))
        SQL = Replace(SQL, "$FECHAINI$", Me.oArchivoRepBE.FechaIni)
        SQL = Replace(SQL, "$FECHAFIN$", Me.oArchivoRepBE.FechaFin)
        SQL = Replace(SQL, "$BODEGAINI$", Vb2Sql(Me.oArchivoRepBE.BodegaIni, 8))
        SQL = Replace(SQL, "$BODEGAFIN$", Vb2Sql(Me.oArchivoRepBE.BodegaFin, 8))
        SQL = Replace(SQL, "$DOCTOSFORMULA$", Documentos)
        SQL = Replace(SQL, "$TIPORP$", SqlOrderBy)

        cmd.CommandText = SQL
        oDataReaderArch = cmd.ExecuteReader()

        ' On True the reader stays open on its first row and is consumed by GenerarArchivoExpDAOT;
        ' on False it is closed.
        If Not oDataReaderArch.Read Then
            MsgBox("No existen documentos válidos según los parámetros ingresados.", MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
            oDataReaderArch.Close()
            cmd.Dispose()
            Return False
        Else
            cmd.Dispose()
            Return True
        End If

    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Critical, gStrAplicacion)
        Return False
    End Try
End Function

''' <summary>
''' Second half of the DAOT file, valid only after GenerarArchivoDAOT has returned True. Each row
''' becomes one line: a running number from 1 followed by twelve fields, with each item followed by
''' '|', so every line ends with the separator. The body is appended to Path, a backslash and the
''' name, and the file is created if needed.
''' </summary>
Public Function GenerarArchivoExpDAOT(ByVal strNomArchivo As String) As Boolean
    Dim Linea As String
    Dim separador As String = "|"
    Dim Salida As String = ""
    Dim i As Long = 1
    Dim While1 As Boolean = True
    Dim Archivo As String = ""
    ' Writes the current row first and only then reads the next one, because GenerarArchivoDAOT
    ' has already positioned the reader; the loop ends when Read finds no further row.
    Do While While1
        Salida &= i & separador
        Salida &= Sql2Vb(oDataReaderArch("TipoDoctoDeclarante"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("NumDoctoDeclarante"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("AñoEmisión"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("TipoPersonaDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("TipoDoctoDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("NumDoctoDeclarado"), 8) & separador
        ' Math.Round rounds halves to the even integer, so 10.5 gives 10 and 11.5 gives 12.
        Salida &= Sql2Vb(Math.Round(oDataReaderArch("MontoTotal")), 5) & separador
        Salida &= Sql2Vb(oDataReaderArch("ApPaternoDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("ApMaternoDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("PriNombreDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("SegNombreDeclarado"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("RazonSocial"), 8) & separador

        Salida &= vbCrLf
        If Not oDataReaderArch.Read Then
            While1 = False
        End If
        i = i + 1
    Loop
    Archivo = oArchivoRepBE.Path & "\" & strNomArchivo
    ' The third argument appends, so running the export twice with the same name adds the rows
    ' again after the first set.
    FileIO.FileSystem.WriteAllText(Archivo, Salida, True)
    Return True
End Function

''' <summary>
''' First half of the movement file. It finds the opening and closing inventory dates around
''' FechaIni, then builds a UNION of one opening-balance row per product (Control 'CABECERA1') and
''' one row per document line in the range (Control 'DETALLE'), ordered so that each product's
''' opening row comes first. On True oDataReaderArch is left on the first row for
''' GenerarArchivoCSVExp. It requires Initialize_AuxArchivoDat, and the Tabla1-4 extra columns
''' appear only after ListValue(fhc_TablasPeru).
''' </summary>
Public Function GenerarArchivoCSV() As Boolean
    Dim SQL As String
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim bOk As Boolean
    Dim FechaCierreAperturaI As Date
    Dim FechaPeriodo As Date
    Dim Document As String = ""
    Dim a As String
    Dim CadenaSQL_resumido As String
    Dim CadenaSQL_detallado As String
    Dim CadenaSQL As String = ""
    Dim sReportePeru As String
    Dim LineFields As String = ""
    Dim Dia As New Date
    Dim Resuelto As Integer

    Try

        Dim Periodo As String
        Dim Cont As Integer = 1


        Periodo = Config_Periodos.Item(1)
        bOk = False


        'OBTIENE LA FECHA DEL ULTIMO DOCUMENTO DE APERTURA CON RESPECTO AL 
        'INICIO DEL PERIODO
        'ahora tomamos la fecha de inicio en la cual esta parado el usuario.

        cmd.CommandTimeout = gTimeOut
        cn.ConnectionString = gStrConexion
        cn.Open()
        cmd.Connection = cn

        ' Latest date of an 'Apertura (i)' document on or before FechaIni, or the 1900 sentinel
        ' when there is none. It runs before the date defaults below, so it uses FechaIni as the
        ' user left it.
        SQL = "select top 1 fecha from documento where fecha <= '$FECHAINI$' and empresa ='$EMPRESA$' and tipoDocto in "
        SQL = SQL + " (select tipoDocto from tipoDocumento where empresa ='$EMPRESA$' and clase ='Apertura (i)') "
        SQL = SQL + " group by fecha order by fecha desc"
        SQL = Replace(SQL, "$FECHAINI$", Me.oArchivoRepBE.FechaIni)
        SQL = Replace(SQL, "$EMPRESA$", Me.oArchivoRepBE.Empresa)
        cmd.CommandText = SQL
        oDataReaderArch = cmd.ExecuteReader()
        If Not oDataReaderArch.Read Then
            FechaCierreAperturaI = CDate("01-01-1900")
        Else
            FechaCierreAperturaI = oDataReaderArch("Fecha")
            If bOk Then
                Me.oArchivoRepBE.FechaIni = FechaCierreAperturaI
            End If
        End If

        ' Same date defaults as in GenerarArchivoDAOT: an end date alone is copied to the start,
        ' and with no dates the start becomes the first day of period item 1.
        If Me.oArchivoRepBE.FechaIni = "01-01-1900" And Me.oArchivoRepBE.FechaFin <> "01-01-1900" Then
            bOk = True
            Me.oArchivoRepBE.FechaIni = Me.oArchivoRepBE.FechaFin

        End If
        If Me.oArchivoRepBE.FechaIni = "01-01-1900" Then
            Me.oArchivoRepBE.FechaIni = Vb2Sql(DateSerial(Val(Left(Periodo, 4)), Val(Right(Periodo, 2)), 1), 7)
        End If
        oDataReaderArch.Close()


        'SE BUSCA LA FECHA EN LA CUAL INICIA EL SALDO INICIAL.
        'El SALDO inicial será recalculado siempre del documento de cierre (I) anterior a la fecha de inicio del informe.
        'o se cargará el articulo con cell "0" la fecha de inicio de mov
        SQL = "select top 1 fecha from documento where fecha < '$FECHAINI$' and empresa ='$EMPRESA$' and tipoDocto in "
        SQL = SQL + " (select tipoDocto from tipoDocumento where empresa ='$EMPRESA$' and clase ='cierre (i)') "
        SQL = SQL + " group by fecha order by fecha desc"
        SQL = Replace(SQL, "$FECHAINI$", Me.oArchivoRepBE.FechaIni)
        SQL = Replace(SQL, "$EMPRESA$", Me.oArchivoRepBE.Empresa)


        cmd.CommandText = SQL
        oDataReaderArch = cmd.ExecuteReader()
        ' Latest 'cierre (i)' date strictly before FechaIni. A closing exactly one day before
        ' FechaIni makes FechaIniA the closing date; an earlier closing, or none, makes it
        ' FechaIni.
        If oDataReaderArch.Read Then
            If DateAdd(DateInterval.Day, 1, oDataReaderArch("Fecha")) < Me.oArchivoRepBE.FechaIni Then
                FechaIniA = Me.oArchivoRepBE.FechaIni
            Else
                FechaIniA = oDataReaderArch("Fecha")
            End If
        Else
            FechaIniA = Me.oArchivoRepBE.FechaIni
        End If
        oDataReaderArch.Close()


        'fechaworking nos define el comportamiento de la proporción entre unidades

        If FechaCierreAperturaI = Me.oArchivoRepBE.FechaIni Then
            ' The opening date then overrides FechaIniA and sets Resuelto, which becomes $UNO$ in
            ' the adjustment subquery. An opening on FechaIni gives FechaIniA = FechaIni and
            ' Resuelto 2, so that subquery returns nothing. An opening before FechaIni, including
            ' the 1900 sentinel when none exists, gives FechaIniA = the day before FechaIni and
            ' Resuelto 1, so valuation adjustments up to that day are added to the opening value.
            FechaIniA = Me.oArchivoRepBE.FechaIni
            Resuelto = 2
        ElseIf FechaCierreAperturaI < Me.oArchivoRepBE.FechaIni Then
            FechaIniA = DateAdd(DateInterval.Day, -1, Me.oArchivoRepBE.FechaIni)
            Resuelto = 1
        End If


        ' Start of the accounting year that holds FechaIni. With MesInicioPeriodo 4, a FechaIni in
        ' month 2 gives day 1 of month 4 of the previous year, and a FechaIni in month 5 gives the
        ' same year.
        If Month(Me.oArchivoRepBE.FechaIni) < MesInicioPeriodo Then
            FechaPeriodo = "01-" & MesInicioPeriodo & "-" & (Year(Me.oArchivoRepBE.FechaIni) - 1)
        Else
            FechaPeriodo = "01-" & MesInicioPeriodo & "-" & (Year(Me.oArchivoRepBE.FechaIni))
        End If

        'SE DEFINE EL FACTORE COMO SALDO INICIAL
        'PARA EL CASO DE QUE LAS UNDIDADES NO TENGAN COSTEO POR BODEGA.

        SQL = " set transaction isolation level read uncommitted "
        ' Opening-balance part: one row per product, summing quantity times inventory factor from
        ' the opening date to FechaIniA. COSTO is the weighted average CUP: 10 units at 5 and 10
        ' at 7 give (50 + 70) / 20 = 6, and COSTOTOTAL is 20 * 6 = 120. The column aliases of this
        ' part name the columns of the whole UNION.
        SQL = SQL + " select 'CABECERA1' as 'Control', NULL AS 'DOCUMENTOD.FACTORINVENTARIO', \"
        SQL = SQL + " 'Saldo Inicial' as 'DOCUMENTOD.TIPODOCTO', NULL as 'DOCUMENTOD.CORRELATIVO', \"
        SQL = SQL + " NULL as 'DOCUMENTO.NUMERO', '$FECHASALDO$' as 'DOCUMENTOD.FECHA', $BODEGACOSTO$ as 'DOCUMENTOD.BODEGA',\"
        SQL = SQL + " sum (coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.ENTRADA',\"
        SQL = SQL + " sum (coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.SALDOINICIAL', NULL as 'DOCUMENTOD.PRECIO',\"
        SQL = SQL + " NULL as 'DOCUMENTOD.PRECIOAJUSTADO', \"
        SQL = SQL + " Sum (coalesce(DOCUMENTOD.CUP*DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0))/sum(coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.COSTO',\"
        SQL = SQL + " sum (coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) * (Sum(coalesce(DOCUMENTOD.CUP*DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) / sum(coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0))) as 'DOCUMENTOD.COSTOTOTAL',\"
        ' Opening value: the smallest adjustment total from subquery x, plus each line's quantity
        ' times its Costo when the factor is 1 or its Cup otherwise (the 'N' = 'S' test is false),
        ' rounded to 4 decimals and signed by the factor.
        SQL = SQL + " coalesce(min(x.precio),0) + " & _
                  "  sum (coalesce(Round(DOCUMENTOD.CANTIDAD*" & _
                  "  case when DOCUMENTOD.FACTORINVENTARIO = 1 or ('N' = 'S' and DOCUMENTOD.FACTORINVENTARIO = -1 and documentod.cantidad < 0) then DOCUMENTOD.Costo Else Documentod.Cup End, 4)* DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.VALORENTRADA', "
        SQL = SQL + " PRODUCTO.PRODUCTO as 'PRODUCTO.PRODUCTO', PRODUCTO.GLOSA as 'PRODUCTO.GLOSA', \"
        SQL = SQL + " NULL, '' as 'PRODUCTO.FAMILIA', '' as 'PRODUCTO.SUBFAMILIA',NULL,NULL,NULL,NULL As COSTOPERDIDA \"
        ' cup of the opening row: PRECIO for factor-0 lines, otherwise Costo * quantity * factor;
        ' the sum is divided by the net units and rounded to SysDecimalesC through $DecimalBP$.
        If Me.oArchivoRepBE.CosteoBodega = "S" Then
            SQL = SQL + " , round(Sum (coalesce(CASE DOCUMENTOD.FACTORINVENTARIO WHEN 0 THEN DOCUMENTOD.PRECIO ELSE DOCUMENTOD.COSTO*DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO END,0))/sum(coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) ,$DecimalBP$) as 'documentod.cup'\"
        Else
            If Me.oArchivoRepBE.BodegaIni = "" And Me.oArchivoRepBE.BodegaFin = "" Then
                SQL = SQL + " , round(Sum (coalesce(CASE DOCUMENTOD.FACTORINVENTARIO WHEN 0 THEN DOCUMENTOD.PRECIO ELSE DOCUMENTOD.COSTO*DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO END,0))/sum(coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) ,$DecimalBP$) as 'documentod.cup'\"
            Else
                SQL = SQL + " , round(Sum (coalesce(CASE DOCUMENTOD.FACTORINVENTARIO WHEN 0 THEN DOCUMENTOD.PRECIO ELSE DOCUMENTOD.COSTO*DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO END,0))/sum(coalesce(DOCUMENTOD.CANTIDAD*DOCUMENTOD.FACTORINVENTARIO,0)) ,$DecimalBP$) as 'documentod.cup'\"
            End If
        End If
        SQL = SQL + " , NULL as 'FactorE', Null as 'FechaUmodif' \"
        SQL = SQL + ", NULL AS SERIE, NULL AS HORA, Null as Linea, '$Empresa$' as Empresa,null as ubicacion,null as lote, null as proveedor,producto.unidad "
        ' Units held in consignment warehouses (warehouse texto2 = 'S'), signed like the other
        ' units.
        SQL = SQL + ", SUM(coalesce(CASE WHEN bod.texto2='S' THEN DOCUMENTOD.CANTIDAD ELSE 0 END*DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.ENTRADACONSIG' \"
        ' The blank analysis columns and class keep this half's column count equal to the detail
        ' half's thirty Analisis columns plus Clase. A UNION needs the same number of columns in
        ' both halves, so any column added to one half needs its twin in the other.
        SQL = SQL + " ,'' Analisis1, '' Analisis2, '' Analisis3, '' Analisis4, '' Analisis5, '' Analisis6, '' Analisis7, '' Analisis8, '' Analisis9, '' Analisis10, '' Analisis11, '' Analisis12, '' Analisis13, '' Analisis14, '' Analisis15, '' Analisis16, '' Analisis17, '' Analisis18, '' Analisis19, '' Analisis20, "
        SQL = SQL + "  '' Analisis21, '' Analisis22, '' Analisis23, '' Analisis24, '' Analisis25, '' Analisis26, '' Analisis27, '' Analisis28, '' Analisis29, '' Analisis30, '' as 'TIPODOCUMENTO.CLASE' "

        ' The code-table columns are added under the same conditions to both select lists and both
        ' GROUP BY clauses, which keeps the halves aligned; their names replace the $TABLAn$
        ' placeholders at the end.
        If Me.oArchivoRepBE.Tabla3_Peru <> "" Then
            SQL = SQL & " ,producto.$TABLA3$ 'PERU_TABLA3' "
        End If
        If Me.oArchivoRepBE.Tabla2_Peru <> "" Then
            SQL = SQL & ",producto.$TABLA2$ 'PERU_TABLA2' "
        End If

        If Me.oArchivoRepBE.Tabla1_Peru <> "" Then
            SQL = SQL & ",documento.$TABLA1$ 'PERU_TABLA1' "
        End If
        If Me.oArchivoRepBE.Tabla4_Peru <> "" Then
            SQL = SQL & ", documento.$TABLA4$ 'PERU_TABLA4' "
        End If
        SQL = SQL + " FROM  documento INNER JOIN DocumentoD ON documento.Empresa=documentod.Empresa AND documento.TipoDocto=documentod.TipoDocto \"
        SQL = SQL + " AND documento.Correlativo=documentod.Correlativo LEFT JOIN gen_tabcod bod ON bod.codigo = documentod.bodega AND bod.EMPRESA=documentod.Empresa AND \"
        SQL = SQL + " bod.tipo = (SELECT texto FROM   gen_tabcod WHERE  empresa = '$EMPRESA$' AND tipo = 'CONFIG.TABDOC' AND codigo = 'BODEGA') LEFT JOIN producto ON producto.EMPRESA=documentod.empresa AND documentod.Producto= PRODUCTO.PRODUCTO \"
        ' Subquery x sums the 'Ajuste valorizado' prices per product and warehouse between the
        ' opening date and FechaIniA. The $UNO$ = 1 test switches it on only when Resuelto is 1.
        SQL = SQL + " LEFT JOIN (select sum(j.precio) 'Precio', j.producto, j.bodega from documentod J  where j.empresa = '$EMPRESA$' and j.tipodocto = 'Ajuste valorizado' and j.fecha <= '$FECHAINIA$' and j.fecha >='$FECHAINIAPERTURA$' and j.vigente <> 'A' and $UNO$ = 1  group by j.producto, j.bodega) x ON producto.producto = x.producto and documentod.Bodega=x.Bodega "
        SQL = SQL + " where producto.empresa = '$EMPRESA$' and \"
        SQL = SQL + "       producto.costeable='S' and \"
        SQL = SQL & IIf(Len(oArchivoRepBE.ProductoIni) <> 0, "       producto.producto >= '$PRODUCTOINICIAL$' and\", "")
        SQL = SQL & IIf(Len(oArchivoRepBE.ProductoFin) <> 0, "       producto.producto <= '$PRODUCTOFINAL$' and\", "")
        SQL = SQL + "       documentod.empresa = producto.empresa and\"
        SQL = SQL + "       documentod.producto = producto.producto and\"
        SQL = SQL + "       (documentod.factorinventario <> 0  or documentod.tipodocto = 'Ajuste valorizado') \"
        SQL = SQL & IIf(Len(oArchivoRepBE.BodegaIni) <> 0, "       and documentod.bodega >= '$BODEGAINICIAL$' \", "")
        SQL = SQL & IIf(Len(oArchivoRepBE.BodegaFin) <> 0, "       and documentod.bodega <= '$BODEGAFINAL$' \", "")
        ' Dia is the default Date value, so the bound on FechaIniA is added unless FechaIni is
        ' that default.
        SQL = SQL & IIf(DateDiff("s", Dia, oArchivoRepBE.FechaIni) <> 0, "        and documentod.fecha <= '$FECHAINIA$'\", "")


        ' Consignment warehouses are excluded unless BodegaCons is set.
        If Not oArchivoRepBE.BodegaCons Then
            SQL = SQL + "and documentod.bodega in (select codigo  from gen_tabcod where empresa = '$EMPRESA$' and COALESCE(texto2,'') <> 'S' and tipo in (select texto from gen_tabcod "
            SQL = SQL + "   where empresa = '$EMPRESA$'  and  tipo = 'CONFIG.TABDOC' and  codigo = 'BODEGA') )"
        End If

        SQL = SQL + "and documentod.fecha >='$FECHAINIAPERTURA$'\ "

        SQL = SQL + " and documentod.tipodocto = documento.tipodocto and documentod.correlativo = documento.correlativo"
        SQL = SQL + " and documentod.empresa = documento.empresa and  documento.vigencia <> 'A' and documento.aprobacion = 'S' "

        SQL = SQL + " AND bod.empresa='$EMPRESA$' "

        ' When the opening date equals FechaIniA, only the opening documents themselves form the
        ' balance.
        If FechaCierreAperturaI = FechaIniA Then
            SQL = SQL + "   and documentod.tipodocto in (select tipoDocto from tipoDocumento where clase in ('apertura (i)')) "
        End If

        ' $BODEGACOSTOG$ is replaced by a blank and $BODEGACOSTO$ by Null below, so the opening
        ' row covers each product across the selected warehouses rather than each warehouse.
        SQL = SQL + " group by PRODUCTO.PRODUCTO,PRODUCTO.GLOSA,PRODUCTO.TIPOPRODUCTO,PRODUCTO.FAMILIA,PRODUCTO.SUBFAMILIA,PRODUCTO.TIPO, $BODEGACOSTOG$\"

        SQL = SQL + "          PRODUCTO.SUBTIPO,PRODUCTO.VIGENTE,producto.unidad "

        If Me.oArchivoRepBE.Tabla3_Peru <> "" Then
            SQL = SQL & " ,producto.$TABLA3$"
        End If
        If Me.oArchivoRepBE.Tabla2_Peru <> "" Then
            SQL = SQL & ",producto.$TABLA2$"
        End If

        If Me.oArchivoRepBE.Tabla1_Peru <> "" Then
            SQL = SQL & ",documento.$TABLA1$"
        End If
        If Me.oArchivoRepBE.Tabla4_Peru <> "" Then
            SQL = SQL & ", documento.$TABLA4$"
        End If

        ' Products whose net units are zero get no opening row.
        SQL = SQL & " having producto.producto <> '' and sum(coalesce(documentod.factorinventario*documentod.cantidad,0)) <> 0\"
        ' With ProdMovto set, a product also needs at least one line with an inventory factor
        ' inside the report range and the warehouse bounds.
        If Me.oArchivoRepBE.ProdMovto Then
            SQL = SQL + " and exists(select distinct documentod.producto\"
            SQL = SQL + " from documentod\"
            SQL = SQL + " where documentod.producto = producto.producto and\"
            SQL = SQL + " documentod.empresa = '$EMPRESA$' and documentod.factorinventario <> 0\"
            SQL = SQL & IIf(Len(oArchivoRepBE.BodegaIni) <> 0, " and documentod.bodega >= '$BODEGAINICIAL$' \", "")
            SQL = SQL & IIf(Len(oArchivoRepBE.BodegaFin) <> 0, " and documentod.bodega <= '$BODEGAFINAL$'\ ", "")
            SQL = SQL & IIf(DateDiff("s", Dia, oArchivoRepBE.FechaIni) <> 0, " and documentod.fecha >= '$FECHAINI$'\", "")
            SQL = SQL & IIf(DateDiff("s", Dia, oArchivoRepBE.FechaFin) <> 0, " and documentod.fecha <= '$FECHAFIN$'\", "")
            SQL = SQL + ")\"
        End If


        'Proceso de inscripcion de las entradas de almacen (DESGLOSE Vs todo el contenido del mismo documento)
        '------------------------------------------------------------------------------------------------------
        SQL = SQL & "\ Union all \"
        ' Detail part: one row per document line group from FechaIni to FechaFin. In a UNION the
        ' result columns take the names of the first SELECT, so the aliases here have no effect
        ' and GenerarArchivoCSVExp reads the names given in the opening part.
        SQL = SQL + " select 'DETALLE', DOCUMENTOD.FACTORINVENTARIO, \"
        SQL = SQL + " DOCUMENTOD.TIPODOCTO,DOCUMENTOD.CORRELATIVO,DOCUMENTO.NUMERO,DOCUMENTOD.FECHA,DOCUMENTOD.BODEGA as 'Documentod.fecha',\"
        SQL = SQL + " sum (coalesce(DOCUMENTOD.CANTIDAD * DOCUMENTOD.FACTORINVENTARIO,0)),NULL,DOCUMENTOD.PRECIO,\"
        ' Adjusted price: 0 for valuation adjustments and 'CMonetaria Def. (i)' lines. For outputs
        ' (factor -1) it is Costo only when the quantity is negative and COSTEOBODEGA is 'S', else
        ' 0. For other lines it is Cup on production orders whose type factor is 0, else Costo.
        SQL = SQL + " PRECIOAJUSTADO = case when (documentod.tipodocto = 'ajuste valorizado' or tdocto.clase='CMonetaria Def. (i)') then 0 else case documentod.factorinventario when -1 \"
        SQL = SQL + " then case when max(documentod.cantidad) < 0 "
        SQL = SQL + " and (SELECT Texto FROM Gen_Tabcod WHERE empresa='$EMPRESA$' and tipo='CONFIG.COMERCIAL' and codigo in ('COSTEOBODEGA')) = 'S' \"
        SQL = SQL + " then documentod.costo else 0 end  \"
        SQL = SQL + " else  case When TDocto.clase = 'Orden de Producción (p)' \"
        SQL = SQL + " and tdocto.Factorinventario = 0 then documentod.cup  \"
        SQL = SQL + " Else DOCUMENTOD.Costo End end end, \"

        ' Line value: the summed price for 'ajuste valorizado', and price times quantity rounded
        ' to whole units for 'cmonetaria def. (i)'. Otherwise it is quantity times Costo (type
        ' factor 1, or COSTEOBODEGA 'S' with a negative output) or Cup, rounded to $Decimal$ = 8
        ' places and signed by the factor.
        SQL = SQL + " DOCUMENTOD.COSTO,NULL, (case when documentod.tipodocto = 'ajuste valorizado' then  sum(documentod.precio) else case when tdocto.clase ='cmonetaria def. (i)' then round(sum((documentod.precio)*documentod.cantidad),0) else sum (coalesce(Round(DOCUMENTOD.CANTIDAD *"
        SQL = SQL + " case when tdocto.Factorinventario = 1 or ($COSTEOBODEGA$ = 'S' and tdocto.Factorinventario = -1 and documentod.cantidad < 0) " & _
        "\"
        SQL = SQL + " then DOCUMENTOD.Costo Else Documentod.Cup End, $Decimal$) " & _
        "\"
        SQL = SQL + "* DOCUMENTOD.FACTORINVENTARIO,0)) end end),DOCUMENTOD.PRODUCTO,PRODUCTO.GLOSA\"
        SQL = SQL + " ,NULL,'','',NULL,NULL,NULL \"
        SQL = SQL + " ,tdocto.Clase, (case tdocto.clase when 'cmonetaria def. (i)' then documentod.costo + documentod.precio else documentod.cup end ) as 'documentod.cup' \"
        ' FactorE orders same-day lines, sorted descending: 3 and 2 for net entries (3 on
        ' transfers), 1 for valuation adjustments without net units, and -1 and -3 for exits. So
        ' on one date an entry (2) is listed before an adjustment (1), and both come before an
        ' exit (-1).
        SQL = SQL + " , case when  TDocto.clase <> 'Traspaso (i)' then (case when  sum (coalesce(DOCUMENTOD.CANTIDAD * DOCUMENTOD.FACTORINVENTARIO,0)) > 0\"
        SQL = SQL + " then 2 else  (case when documentod.tipodocto ='Ajuste valorizado'  then 1 else  -1 end) end) else  (case when  sum (coalesce(DOCUMENTOD.CANTIDAD * DOCUMENTOD.FACTORINVENTARIO,0)) > 0  then 3 else  -3 end) end as 'FactorE', Documento.FechaUmodif as 'FechaUmodif' \ "
        SQL = SQL + " ,NULL as Serie , Documento.Hora as Hora, 1 as 'Linea' , documentod.empresa,documentod.ubicacion,documentod.lote, documento.proveedor ,producto.unidad "
        SQL = SQL + ", SUM(coalesce(CASE WHEN bod.texto2='S' THEN DOCUMENTOD.CANTIDAD ELSE 0 END*DOCUMENTOD.FACTORINVENTARIO,0)) as 'DOCUMENTOD.ENTRADACONSIG' \"
        SQL = SQL + " , Documentod.Analisis1, Documentod.Analisis2, Documentod.Analisis3, Documentod.Analisis4, Documentod.Analisis5, Documentod.Analisis6, Documentod.Analisis7, Documentod.Analisis8, Documentod.Analisis9, Documentod.Analisis10, Documentod.Analisis11, Documentod.Analisis12, Documentod.Analisis13 \ "
        SQL = SQL + " , Documentod.Analisis14, Documentod.Analisis15, Documentod.Analisis16, Documentod.Analisis17, Documentod.Analisis18, Documentod.Analisis19, Documentod.Analisis20, \ "
        SQL = SQL + " Documentod.Analisis21, Documentod.Analisis22, Documentod.Analisis23, Documentod.Analisis24, Documentod.Analisis25, Documentod.Analisis26, Documentod.Analisis27, Documentod.Analisis28, Documentod.Analisis29, Documentod.Analisis30, TDocto.Clase \ "
        If Me.oArchivoRepBE.Tabla3_Peru <> "" Then
            SQL = SQL & " ,producto.$TABLA3$ 'PERU_TABLA3' "
        End If
        If Me.oArchivoRepBE.Tabla2_Peru <> "" Then
            SQL = SQL & ",producto.$TABLA2$ 'PERU_TABLA2' "
        End If

        If Me.oArchivoRepBE.Tabla1_Peru <> "" Then
            SQL = SQL & ",documento.$TABLA1$ 'PERU_TABLA1' "
        End If
        If Me.oArchivoRepBE.Tabla4_Peru <> "" Then
            SQL = SQL & ", documento.$TABLA4$ 'PERU_TABLA4' "
        End If
        SQL = SQL + " FROM documentod documentod RIGHT JOIN gen_tabcod bod ON bod.codigo = documentod.bodega, documento documento, producto producto, tipodocumento tdocto \"
        SQL = SQL + " where documentod.empresa = '$EMPRESA$' and\"
        SQL = SQL + "       (documentod.factorinventario <> 0  or documentod.tipodocto = 'Ajuste valorizado' "
        ' Monetary-correction lines are let in only when FechaIni and FechaFin fall in different
        ' calendar years.
        SQL = SQL + " or (tdocto.clase = 'cmonetaria def. (i)' and datediff(year,'$FECHAINI$','$FECHAFIN$')>0)) and\"
        SQL = SQL & IIf(Len(Me.oArchivoRepBE.BodegaIni) <> 0, "       documentod.bodega >= '$BODEGAINICIAL$'  and\", "")
        SQL = SQL & IIf(Len(Me.oArchivoRepBE.BodegaFin) <> 0, "       documentod.bodega <= '$BODEGAFINAL$'  and\", "")
        ' When a final warehouse is given, monetary-correction lines are excluded.
        SQL = SQL & IIf(Len(Me.oArchivoRepBE.BodegaFin) <> 0 Or Len(Me.oArchivoRepBE.BodegaFin) <> 0, _
                                "       tdocto.clase <> 'cmonetaria def. (i)'  and\", "")
        SQL = SQL & IIf(DateDiff("s", Dia, oArchivoRepBE.FechaIni) <> 0, _
                                "        documentod.fecha >= '$FECHAINI$' and\", "")
        SQL = SQL & IIf(DateDiff("s", Dia, oArchivoRepBE.FechaFin) <> 0, _
                                "        documentod.fecha <= '$FECHAFIN$' and\", "")

        ' Opening and closing documents, already summarised in the opening row, and the two named
        ' adjustment types are left out of the detail.
        SQL = SQL + "  documentod.tipodocto not in (select tipoDocto from tipoDocumento where empresa = documentod.empresa and clase in ('apertura (i)', 'cierre (i)') or tipodocto in ('AJUSTE T/INV. UFA', 'MERMA T/INV. UFA') ) and \"
        SQL = SQL + "       documentod.empresa = documento.empresa and \"
        SQL = SQL + "       producto.empresa = documentod.empresa and producto.producto = documentod.producto and \"
        SQL = SQL + "       documentod.tipodocto = documento.tipodocto and\"
        SQL = SQL + "       documentod.correlativo = documento.correlativo and\"
        SQL = SQL + "       documento.vigencia <> 'A' and documento.aprobacion = 'S' and\"
        SQL = SQL + "       documentod.empresa = Tdocto.Empresa and Documentod.Tipodocto = Tdocto.TipoDocto and \"
        SQL = SQL + "       documentod.producto in (select prod.producto\"
        SQL = SQL + "                               from producto prod\"
        SQL = SQL + "                               where prod.empresa = '$EMPRESA$' and\"
        SQL = SQL + "                                     prod.costeable='S' \"
        SQL = SQL & IIf(Len(oArchivoRepBE.ProductoIni) <> 0, "                                    and prod.producto >= '$PRODUCTOINICIAL$'\ ", "")
        SQL = SQL & IIf(Len(oArchivoRepBE.ProductoFin) <> 0, "                                    and prod.producto <= '$PRODUCTOFINAL$'\", "")
        SQL = SQL + ")"
        ' Outside consignment mode, the detail still keeps monetary-correction lines that have an
        ' empty warehouse.
        If Not oArchivoRepBE.BodegaCons Then
            SQL = SQL + "and (documentod.bodega in (select codigo  from gen_tabcod where empresa = '$EMPRESA$' and COALESCE(texto2,'') <> 'S' and tipo in (select texto from gen_tabcod "
            SQL = SQL + "   where empresa = '$EMPRESA$'  and  tipo = 'CONFIG.TABDOC' and  codigo = 'BODEGA') ) or (tdocto.clase = 'cmonetaria def. (i)' and documentod.bodega=''))"
        End If
        SQL = SQL + " AND bod.empresa='$EMPRESA$' AND bod.tipo=(SELECT texto FROM gen_tabcod WHERE empresa='$EMPRESA$' AND tipo='CONFIG.TABDOC' AND codigo='BODEGA') "

        SQL = SQL + " group by DOCUMENTOD.TIPODOCTO,DOCUMENTOD.CORRELATIVO,DOCUMENTO.NUMERO,DOCUMENTOD.FECHA,DOCUMENTOD.BODEGA,\"
        SQL = SQL + "          DOCUMENTOD.PRECIO,DOCUMENTOD.PRECIOAJUSTADO,DOCUMENTOD.COSTO,DOCUMENTOD.PRODUCTO,Producto.Glosa,PRODUCTO.TIPOPRODUCTO,PRODUCTO.FAMILIA,PRODUCTO.SUBFAMILIA,PRODUCTO.TIPO,\"
        SQL = SQL + "          PRODUCTO.SUBTIPO,PRODUCTO.VIGENTE, \"
        SQL = SQL + "          DOCUMENTOD.FACTORINVENTARIO, TDocto.Factorinventario,tdocto.clase, documentod.cup, Documento.fechaumodif, Documento.Hora, documentod.Empresa,documentod.ubicacion,documentod.lote, documento.proveedor,producto.unidad "
        SQL = SQL + " , Documentod.Analisis1, Documentod.Analisis2, Documentod.Analisis3, Documentod.Analisis4, Documentod.Analisis5, Documentod.Analisis6, Documentod.Analisis7, Documentod.Analisis8, \"
        SQL = SQL + " Documentod.Analisis9, Documentod.Analisis10, Documentod.Analisis11, Documentod.Analisis12, Documentod.Analisis13 , Documentod.Analisis14, Documentod.Analisis15, Documentod.Analisis16, \"
        SQL = SQL + " Documentod.Analisis17, Documentod.Analisis18, Documentod.Analisis19, Documentod.Analisis20, Documentod.Analisis21, Documentod.Analisis22, Documentod.Analisis23 , Documentod.Analisis24, Documentod.Analisis25, Documentod.Analisis26, Documentod.Analisis27, Documentod.Analisis28, Documentod.Analisis29, Documentod.Analisis30 "
        If Me.oArchivoRepBE.Tabla3_Peru <> "" Then
            SQL = SQL & " ,producto.$TABLA3$"
        End If
        If Me.oArchivoRepBE.Tabla2_Peru <> "" Then
            SQL = SQL & ",producto.$TABLA2$"
        End If
        If Me.oArchivoRepBE.Tabla1_Peru <> "" Then
            SQL = SQL & ",documento.$TABLA1$"
        End If
        If Me.oArchivoRepBE.Tabla4_Peru <> "" Then
            SQL = SQL & ", documento.$TABLA4$"
        End If
        SQL = SQL + " having DOCUMENTOD.PRODUCTO <> '' \"
        ' Control is column 1, and 'CABECERA1' sorts before 'DETALLE', so each product's opening
        ' row precedes its movements. Rows are then ordered by date, FactorE descending, last
        ' change, time and line.
        SQL = SQL + " Order By 'producto.producto', 1, 'documentod.fecha' , 'FactorE' DESC, 'fechaumodif', hora, 'Linea' "

        SQL = Replace(SQL, "$BODEGACOSTO$", "Null") 'Si x el informe es doblemente valorizado siempre lo cntabiliza como bodegamovto cta1
        SQL = Replace(SQL, "$FAMILIACOSTO$", "Null")
        SQL = Replace(SQL, "$SUBFAMILIACOSTO$", "Null")
        SQL = Replace(SQL, "$BODEGACOSTOG$", " ")

        ' Break markers are turned into CR LF before the values are inserted, so backslashes in
        ' codes reach the query unchanged. Text values go through Vb2Sql type 8, which doubles
        ' single quotes; dates are inserted as the entity or the local variables hold them.
        SQL = Replace(SQL, "\", vbCrLf)
        SQL = Replace(SQL, "$EMPRESA$", Me.oArchivoRepBE.Empresa)
        SQL = Replace(SQL, "$PRODUCTOINICIAL$", Vb2Sql(Me.oArchivoRepBE.ProductoIni, 8))
        SQL = Replace(SQL, "$PRODUCTOFINAL$", Vb2Sql(Me.oArchivoRepBE.ProductoFin, 8))
        SQL = Replace(SQL, "$FECHAINI$", Me.oArchivoRepBE.FechaIni)
        SQL = Replace(SQL, "$FECHAFIN$", Me.oArchivoRepBE.FechaFin)
        SQL = Replace(SQL, "$BODEGAINICIAL$", Vb2Sql(Me.oArchivoRepBE.BodegaIni, 8))
        SQL = Replace(SQL, "$BODEGAFINAL$", Vb2Sql(Me.oArchivoRepBE.BodegaFin, 8))
        SQL = Replace(SQL, "$Decimal$", 8)
        SQL = Replace(SQL, "$DecimalBP$", Me.oArchivoRepBE.SysDecimalesC)
        ' The opening row shows the day before FechaIni as its date.
        SQL = Replace(SQL, "$FECHASALDO$", DateAdd(DateInterval.Day, -1, Me.oArchivoRepBE.FechaIni))
        SQL = Replace(SQL, "$FECHAINIA$", FechaIniA)
        SQL = Replace(SQL, "$FECHAINIAPERTURA$", FechaCierreAperturaI)
        SQL = Replace(SQL, "$UNO$", Resuelto)
        SQL = Replace(SQL, "$ProductosConMov$", IIf(Me.oArchivoRepBE.ProdMovto, "S", "N"))
        SQL = Replace(SQL, "$FECHAINIPERIODO$", FechaPeriodo)
        SQL = Replace(SQL, "$Periodo$", Vb2Sql(Year(Me.oArchivoRepBE.FechaIni), 8))
        ' COSTEOBODEGA is embedded as a quoted literal, so an unset value becomes ''.
        SQL = Replace(SQL, "$COSTEOBODEGA$", "'" & Me.oArchivoRepBE.CosteoBodega & "'")

        SQL = Replace(SQL, "$ORDENSERIE$", "")
        SQL = Replace(SQL, "$TABLA3$", Me.oArchivoRepBE.Tabla3_Peru) 'Tablas del maestro de productos
        SQL = Replace(SQL, "$TABLA2$", Me.oArchivoRepBE.Tabla2_Peru)
        SQL = Replace(SQL, "$TABLA1$", Me.oArchivoRepBE.Tabla1_Peru) 'Tablas de documentos
        SQL = Replace(SQL, "$TABLA4$", Me.oArchivoRepBE.Tabla4_Peru)
        cmd.CommandText = SQL
        oDataReaderArch = cmd.ExecuteReader()
        ' On True the reader is left on its first row for GenerarArchivoCSVExp; on False it is
        ' closed.
        If Not oDataReaderArch.Read Then
            MsgBox("No existen documentos válidos según los parámetros ingresados.", MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
            oDataReaderArch.Close()
            cmd.Dispose()
            Return False
        Else
            cmd.Dispose()
            Return True
        End If

    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Critical, gStrAplicacion)
        Return False
    End Try

End Function

''' <summary>
''' Second half of the movement file, valid only after GenerarArchivoCSV has returned True. It
''' writes a header line, then one line per row with running unit and value balances that restart
''' for each product, and appends everything to Path plus the file name. Restarting the balances per
''' product relies on the query's product ordering. Numbers are formatted by FormatNumber with
''' SysDecimalesC decimals.
''' </summary>
Public Function GenerarArchivoCSVExp(ByVal strNomArchivo As String) As Boolean
    Dim Linea As String
    Dim separador As String = "|"
    Dim builder As New Text.StringBuilder
    Dim Salida As String = ""
    Dim i As Long = 1
    Dim While1 As Boolean = True
    Dim Archivo_Salida As String = ""
    Dim ProductoAnterior As String = ""
    Dim Saldoant As Double = 0
    Dim ValorEntradaTotal As Double = 0

    Salida = "ARTICULO" & separador & _
    "DESCRIPCION" & separador & _
    "TIPO DOCUMENTO" & separador & _
    "FECHA" & separador & _
    "BODEGA" & separador & _
    "NUMERO" & separador & _
    "ENTRADAS" & separador & _
    "SALIDAS" & separador & _
    "SALDO" & separador & _
    "U.COMPRA" & separador & _
    "COSTO" & separador & _
    "DEBE" & separador & _
    "HABER" & separador & _
    "SALDO"

    Salida &= vbCrLf
    builder.Append(Salida)
    Do While While1


        'Actualiza los totales de las entradas con cada articulo
        If ProductoAnterior <> Sql2Vb(oDataReaderArch("PRODUCTO.PRODUCTO"), 8) Then
            ' A new product code restarts both running totals; this works because the rows arrive
            ' grouped by product.
            ProductoAnterior = Sql2Vb(oDataReaderArch("PRODUCTO.PRODUCTO"), 8)
            Saldoant = 0
            ValorEntradaTotal = 0
        End If


        Salida = Sql2Vb(oDataReaderArch("PRODUCTO.PRODUCTO"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("PRODUCTO.GLOSA"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("DOCUMENTOD.TIPODOCTO"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("DOCUMENTOD.FECHA"), 7) & separador
        Salida &= Sql2Vb(oDataReaderArch("DOCUMENTOD.BODEGA"), 8) & separador
        Salida &= Sql2Vb(oDataReaderArch("DOCUMENTO.NUMERO"), 8) & separador
        ' Entries and exits show the row's units when they are positive or negative, but the
        ' opening row shows 0 in both columns while its units still enter the running balance. An
        ' opening of 20, an entry of 5 and an exit of 3 give balances of 20, 25 and 22.
        Salida &= FormatNumber(IIf(oDataReaderArch("DOCUMENTOD.ENTRADA") > 0 And oDataReaderArch("CONTROL") <> "CABECERA1", oDataReaderArch("DOCUMENTOD.ENTRADA"), 0), oArchivoRepBE.SysDecimalesC) & separador 'entrada
        Salida &= FormatNumber(IIf(oDataReaderArch("DOCUMENTOD.ENTRADA") < 0 And oDataReaderArch("CONTROL") <> "CABECERA1", Math.Abs(oDataReaderArch("DOCUMENTOD.ENTRADA")), 0), oArchivoRepBE.SysDecimalesC) & separador 'salidas
        Saldoant = Saldoant + IIf(oDataReaderArch("DOCUMENTOD.ENTRADA") Is DBNull.Value, 0, oDataReaderArch("DOCUMENTOD.ENTRADA"))
        Salida &= FormatNumber(Saldoant, oArchivoRepBE.SysDecimalesC) & separador 'saldo
        ' The value balance adds VALORENTRADA for every row whose ENTRADA is not null.
        ValorEntradaTotal = ValorEntradaTotal + IIf(oDataReaderArch("DOCUMENTOD.ENTRADA") Is DBNull.Value, 0, oDataReaderArch("DOCUMENTOD.VALORENTRADA"))
        ' The U.COMPRA column shows the adjusted price, or 0 when it is null.
        Salida &= FormatNumber(IIf(oDataReaderArch("DOCUMENTOD.PRECIOAJUSTADO") Is DBNull.Value, 0, oDataReaderArch("DOCUMENTOD.PRECIOAJUSTADO")), oArchivoRepBE.SysDecimalesC) & separador

        ' COSTO shows the row's cup only while both the running units and the running value are
        ' non-zero; otherwise it shows 0.
        Salida &= FormatNumber(IIf(IIf(Saldoant = 0, 0, ValorEntradaTotal) = 0, 0, _
         IIf(IsDBNull(oDataReaderArch("DOCUMENTOD.CUP")), 0, oDataReaderArch("DOCUMENTOD.CUP"))), oArchivoRepBE.SysDecimalesC) & separador 'costo

        ' DEBE and HABER split the row value by sign, and show 0 for the opening row.
        Salida &= FormatNumber(IIf(oDataReaderArch("DOCUMENTOD.VALORENTRADA") > 0 And oDataReaderArch("CONTROL") <> "CABECERA1", oDataReaderArch("DOCUMENTOD.VALORENTRADA"), 0), oArchivoRepBE.SysDecimalesC) & separador
        Salida &= FormatNumber(IIf(oDataReaderArch("DOCUMENTOD.VALORENTRADA") < 0 And oDataReaderArch("CONTROL") <> "CABECERA1", Math.Abs(oDataReaderArch("DOCUMENTOD.VALORENTRADA")), 0), oArchivoRepBE.SysDecimalesC) & separador

        ' The value balance is shown as 0 whenever the running units are 0, even if some value
        ' remains.
        Salida &= FormatNumber(IIf(Saldoant = 0, 0, ValorEntradaTotal), oArchivoRepBE.SysDecimalesC) & separador 'valor saldo

        Salida &= vbCrLf
        builder.Append(Salida)
        If Not oDataReaderArch.Read Then
            While1 = False
        End If
    Loop
    Archivo_Salida = oArchivoRepBE.Path & "\" & strNomArchivo

    ' The file is appended to, so a second export with the same name repeats the header line
    ' before the new rows.
    FileIO.FileSystem.WriteAllText(Archivo_Salida, builder.ToString, True)
    Return True
End Function
#End Region

Public Function Set_Moneda(ByVal Moneda As String, Optional ByRef Paridad As Double = 1) As Boolean
    '---------------------------------------------------------------------------------------------------
    ' Descripcion : Establece los parametros de la moneda indicada
    '---------------------------------------------------------------------------------------------------
    Dim i As Integer
    Dim Ln_Moneda As Integer

    Ln_Moneda = UBound(Tab_Moneda)
    For i = 1 To Ln_Moneda
        If Tab_Moneda(i).Moneda = Moneda Then
            Exit For
        End If
    Next
    If i > UBound(Tab_Moneda) Then
        Exit Function
    End If
    Paridad = Tab_Moneda(i).Paridad
    If Paridad = 0 Then
        Paridad = 1
    End If
    oArchivoRepBE.SysDecimalesI = Tab_Moneda(i).Decim
    oArchivoRepBE.SysDecimalesIP = Tab_Moneda(i).DecimPrecio
    ' Format strings: 2 decimals give '#,##0.00', and 0 or fewer give '#,##0'.
    oArchivoRepBE.SysFormatNumI = "#,##0" & IIf(oArchivoRepBE.SysDecimalesI <= 0, "", "." & StrDup(oArchivoRepBE.SysDecimalesI, "0"))
    oArchivoRepBE.SysFormatNumIP = "#,##0" & IIf(oArchivoRepBE.SysDecimalesIP <= 0, "", "." & StrDup(oArchivoRepBE.SysDecimalesIP, "0"))

    Set_Moneda = True
End Function


#Region "Parciales VB>SQL y SQL>VB"
''' <summary>
''' Turns a value into text for building SQL. With VbType 0 the type comes from VarType: Empty is
''' treated as text, Byte as integer, and Single, Currency and Decimal as double, while anything
''' else keeps its VarType code, so a Date is 7 and a String is 8.
''' </summary>
Public Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0) As String
    '------------------------------------------------------------------------------------------
    ' Descripcion : Retorna valor del campo calculado antes de guardar
    '------------------------------------------------------------------------------------------
    If VbType = 0 Then
        Select Case VarType(VbValue)
            Case 0
                VbType = 8
            Case 17
                VbType = 3
            Case 4, 6, 14
                VbType = 5
            Case Else
                VbType = VarType(VbValue)
        End Select
    End If

    Select Case VbType

        Case Is = 8 'Texto
            ' Doubles each single quote so the text can sit inside a quoted SQL literal: A'B
            ' becomes A''B.
            Return Replace(VbValue, "'", "''")
        Case Is = 5 'Double
            ' Decimal commas from the current culture become points: under a comma culture 1,5
            ' becomes 1.5.
            Return Replace(Format(VbValue, ""), ",", ".")
        Case Is = 3, 20 'Entero, Entero largo
            Return Format(VbValue, "")
        Case Is = 7 'Fecha
            ' The 1900 sentinel yields an empty string. Other dates use month/day/year with
            ' escaped slashes, so the separator stays '/' in any culture.
            If VbValue = "01/01/1900" Then
                Return ""
            Else
                Return Format(VbValue, "MM\/dd\/yyyy")
            End If

        Case Is = 11 'Boolean
            ' Booleans are stored as 'S' or 'N'.
            Return IIf(CBool(VbValue), "S", "N")
        ' Other codes, such as Integer (2), return the value unchanged.
        Case Else
            Return VbValue

    End Select

End Function

''' <summary>
''' Reads a database value into the type the code expects, replacing DBNull (VarType vbNull) with a
''' default: '' for text, 0 for numbers, the '01/01/1900' string for dates and False for flags.
''' </summary>
Public Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object
    '------------------------------------------------------------------------------------------
    ' Descripcion : Retorna Valor desde sql del VB para los campos de la BD y los inicializa
    '------------------------------------------------------------------------------------------

    Select Case VbType

        Case Is = 8 'Texto
            If VarType(SqlValue) = vbNull Then SqlValue = ""
            Return SqlValue
        Case Is = 5 'Double
            If VarType(SqlValue) = vbNull Then SqlValue = 0.0
            ' Decimal values are turned into text with a point before Val, which accepts only '.'
            ' as the decimal separator: under a comma culture 12,5 becomes '12.5' and Val gives
            ' 12.5. Val stops at the first character it cannot read.
            If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
            Return Val(SqlValue)
        Case Is = 3, 20 'Entero largo 20 = decimal bloque precio
            If VarType(SqlValue) = vbNull Then SqlValue = 0.0
            If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
            ' CLng rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
            Return CLng(Val(SqlValue))
        Case Is = 7  'Fecha
            If VarType(SqlValue) = vbNull Then SqlValue = "01/01/1900"
            ' A real 1900-01-01 date is also returned as the '01/01/1900' string, so callers can
            ' compare both cases with that text.
            If SqlValue = DateSerial(1900, 1, 1) Then SqlValue = "01/01/1900"
            Return SqlValue
        Case Is = 11 'Boolean
            If VarType(SqlValue) = vbNull Then SqlValue = ""
            ' Only 'S' counts as True.
            Return SqlValue = "S"
        Case Else
            If VarType(SqlValue) = vbNull Then SqlValue = ""
            Return SqlValue
    End Select

End Function

''' <summary>
''' Converts entered text to the requested type, stores it in VbValue and returns True. Any
''' conversion error jumps to the label, which returns False and leaves VbValue as last assigned.
''' For text, Size cuts the trimmed value; for doubles, a Size of 0 or more turns the number into a
''' FormatNumber string with that many decimals, while the default -1 keeps it numeric. Empty text
''' becomes 0 for numbers.
''' </summary>
Public Function Text2Vb(ByVal TextValue As String, ByVal VbType As Integer, ByRef VbValue As Object, Optional ByVal Size As Integer = -1) As Boolean
    '----------------------------------------------------------------------------------------------------
    ' Descripcion : Retorna Valor convertido al tipo VB de la plantilla y con el tamaño y
    '               decimales necesarios
    ' Parametros
    '      TextValue : Valor en Texto que se va a convertir
    '       VbValue : Valor de retorno del parametro en el tipo correspondiente
    '       VbType : Tipo VB al que se convierte el valor (de la plantilla VB correspondiente)
    '       Size : Largo del texto o cantidad de decimales
    '----------------------------------------------------------------------------------------------------

    On Error GoTo Text2Vb_Error
    Select Case VbType

        Case Is = 8 'Texto
            VbValue = Trim(TextValue)
            If Size > 0 Then
                VbValue = Left(VbValue, Size)
            End If
        Case Is = 5 'Double
            VbValue = CDbl(IIf(TextValue = "", "0", TextValue))
            If Size >= 0 Then
                VbValue = FormatNumber(VbValue, Size)
            End If

        Case Is = 3, 20 'Entero largo
            VbValue = CLng(IIf(TextValue = "", "0", TextValue))

        Case Is = 7
            VbValue = CDate(IIf(TextValue = "", "0", TextValue))

        Case Is = 11 'Boolean
            VbValue = TextValue = "S"

        Case Else
            VbValue = TextValue


    End Select

    Text2Vb = True

Text2Vb_Error:
End Function
#End Region

#Region "Metodos de manipulacion de formulas e informe"
'----------------------------------------------------
Public Function Load_Formulas() As String()
    '----------------------------------------------------------------------------------
    'Se define un arreglo para guardar las formulas que el usuario tenga activas
    '----------------------------------------------------------------------------------
    Dim Cnt As Integer
    ' Load_Formulas lists the distinct formula names of tipodocumentoformula whose document type
    ' is linked to the current report in GEN_TIPDOCFOR, each with its largest factor, and joins
    ' the formulas already saved under the report type (gs.CODIGO). Each row becomes the name plus
    ' ' (+)', or ' (-)' when the largest factor is -1, with a '#' prefix when the formula is
    ' saved: a saved formula with factor -1 gives '#NAME (-)'.
    Dim sqlcmd As SqlCommand
    Dim oCnx As SqlClient.SqlConnection
    Dim mSql As String
    Dim mSqlTe As String
    Dim mSqlTp As String
    Dim sResult As String = ""
    Dim Signo As String
    Dim mCombo As String
    Dim Empresa As String
    Dim dataReaderList As SqlDataReader
    Dim SQL As String = ""
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim SqlOrderBy As String = ""

    sqlcmd = cmd
    sqlcmd.CommandTimeout = gTimeOut
    oCnx = cn
    oCnx.ConnectionString = gStrConexion
    oCnx.Open()
    sqlcmd.Connection = oCnx
    If gFormato = "Informe Ingresos (DAOT)" Then
        SqlOrderBy = "DAOT_INGRESOS"
    Else
        SqlOrderBy = "DAOT_COSTOS"
    End If
    SQL = "select distinct tf.nombre,max(tf.factor) factor, gs.CODIGO from tipodocumentoformula TF INNER JOIN GEN_TABCOD GT " & _
        "\on gt.EMPRESA= tf.empresa and gt.tipo='GEN_TIPDOCFOR' and gt.DESCRIPCION=tf.TipoDocto and gt.TEXTO2='$TIPO$' " & _
        "\left join GEN_TABCOD GS on gs.EMPRESA= tf.empresa and gs.TIPO='$TIPO$' and gs.CODIGO=tf.Nombre " & _
        "\where tf.empresa= '$EMPRESA$' group by tf.nombre ,gs.CODIGO " & _
        "\order by tf.Nombre"

    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", SqlOrderBy)
    SQL = Replace(SQL, "\", vbCrLf)
    sqlcmd.CommandText = SQL
    dataReaderList = sqlcmd.ExecuteReader()
    If IsNothing(dataReaderList) Then
        MsgBox("No existen documentos válidos según los parámetros ingresados.", MsgBoxStyle.Information, oArchivoRepBE.StrAplicacion)
        dataReaderList.Close()
        sqlcmd.Dispose()
        Exit Function
    Else
        Dim Cont As Integer
        Cont = -1
        ' The slots are reset before filling. A 202nd row would fall outside the 0-200 range and
        ' throw.
        ReDim RptFormulas(200)

        Do Until dataReaderList.Read = False
            Cont = Cont + 1
            If Sql2Vb(dataReaderList("factor"), 8) <> "-1" Then
                If Sql2Vb(dataReaderList("codigo"), 8) <> "" Then
                    RptFormulas(Cont) = "#"
                End If
                RptFormulas(Cont) = RptFormulas(Cont) & Sql2Vb(dataReaderList("nombre"), 8) & " (+)"
            Else
                If Sql2Vb(dataReaderList("codigo"), 8) <> "" Then
                    RptFormulas(Cont) = "#"
                End If
                RptFormulas(Cont) = RptFormulas(Cont) & Sql2Vb(dataReaderList("nombre"), 8) & " (-)"
            End If
        Loop
        dataReaderList.Close()
        ' Returns the RptFormulas array itself, so a later change through either reference is seen
        ' by both.
        Return RptFormulas
    End If

End Function
#End Region
#Region "Seccion de insercion de Valores UIT en la base de datos"

''' <summary>
''' Replaces the CONFIG.COMERCIAL row whose code is the report type, setting Valor1 = Cantidad and
''' Valor2 = Monto by deleting the row and inserting it again; ResValUIT reads it back. Both numbers
''' are concatenated into the insert as text.
''' </summary>
Public Function SaveValoresUIT(ByVal Cantidad As Long, ByVal Monto As Double) As String
    Dim SQL As String
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim TipoInforme As String = ""
    Dim Valor2 As Double
    Dim Existe As Boolean

    cmd.CommandTimeout = gTimeOut
    cn.ConnectionString = gStrConexion
    cn.Open()
    cmd.Connection = cn

    Existe = False
    If gFormato = "Informe Ingresos (DAOT)" Then
        TipoInforme = "DAOT_INGRESOS"
    Else
        TipoInforme = "DAOT_COSTOS"
    End If

    '=============================
    SQL = "select * from GEN_TABCOD where empresa= '$EMPRESA$' and tipo = 'CONFIG.COMERCIAL' and codigo='$TIPO$' "
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", TipoInforme)

    cmd.CommandText = SQL
    oDataReaderArch = cmd.ExecuteReader
    If oDataReaderArch.Read Then
        Existe = True
    End If
    oDataReaderArch.Close()


    SQL = "delete gen_tabcod where empresa = '$EMPRESA$' and tipo = 'CONFIG.COMERCIAL' and codigo='$TIPO$' "
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", TipoInforme)

    cmd.CommandText = SQL
    cmd.ExecuteNonQuery()
    SQL = "insert into gen_tabcod (EMPRESA,TIPO,CODIGO,NEMOTECNICO,VALOR1,VALOR2) " _
        & "values('$EMPRESA$','CONFIG.COMERCIAL','$TIPO$','$TIPO$',$CANT$,$MONTO$)"
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", TipoInforme)
    SQL = Replace(SQL, "$CANT$", Cantidad)

    SQL = Replace(SQL, "$MONTO$", Monto)
    cmd.CommandText = SQL
    cmd.ExecuteNonQuery()

End Function

''' <summary>
''' Returns 'Valor1#Valor2' of the CONFIG.COMERCIAL row for TipoRP (for example '2#3600'), or an
''' empty string when there is no such row; with several rows, the last one read wins. The result is
''' also kept in sResValoresUIT.
''' </summary>
Public Function ResValUIT(ByVal TipoRP As String) As String
    Dim SQL As String
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim TipoInforme As String = ""
    Dim Valor2 As Double

    cmd.CommandTimeout = gTimeOut
    cn.ConnectionString = gStrConexion
    cn.Open()
    cmd.Connection = cn

    sResValoresUIT = ""

    SQL = "select valor1,valor2 from gen_tabcod where empresa = '$EMPRESA$' and tipo = 'CONFIG.COMERCIAL' and codigo='$TIPO$' "
    SQL = Replace(SQL, "$EMPRESA$", oArchivoRepBE.Empresa)
    SQL = Replace(SQL, "$TIPO$", Vb2Sql(TipoRP, 8))

    cmd.CommandText = SQL
    oDataReaderArch = cmd.ExecuteReader
    While oDataReaderArch.Read

        sResValoresUIT = Sql2Vb(oDataReaderArch("valor1"), 20) & "#" & Sql2Vb(oDataReaderArch("valor2"), 5)
    End While
    oDataReaderArch.Close()
    Return sResValoresUIT


End Function
#End Region
#Region "Seccion de Almacenamiento de la definicion de las columnas"
'----------------------------------------------------------------
Public Sub ColumnDefSave(ByVal pStr() As String)
    ' ColumnDefSave stores the formula selection for the current report. It makes sure a header
    ' row (Tipo '*', code = report type) exists, deletes every row whose Tipo is the report type,
    ' and inserts one row per non-empty entry of pStr, trimmed and quote-escaped. The header row
    ' has Tipo '*', so the delete leaves it in place. GenerarArchivoDAOT and Load_Formulas read
    ' these rows back.
    Dim i As Integer
    Dim SQL As String
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim TipoInforme As String = ""
    Dim Formula As String
    Dim Cnt As Integer
    Dim Existe As Boolean

    cmd.CommandTimeout = gTimeOut
    cn.ConnectionString = gStrConexion
    cn.Open()
    cmd.Connection = cn

    'busca la existencia del tipo de informe
    Existe = False
    If gFormato = "Informe Ingresos (DAOT)" Then
        TipoInforme = "DAOT_INGRESOS"
    Else
        TipoInforme = "DAOT_COSTOS"
    End If
    'ahora tendremos que isnertar ciertas cosas en la tabla gen_tabcod
    'para calcular valores de configuracion.


    '=============================
    SQL = "select* from GEN_TABCOD where empresa= '$EMPRESA$' and codigo='$TIPO$' "
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", TipoInforme)

    cmd.CommandText = SQL
    oDataReaderArch = cmd.ExecuteReader
    If oDataReaderArch.Read Then
        Existe = True
    End If
    oDataReaderArch.Close()
    If Not Existe Then
        SQL = "insert GEN_TABCOD (EMPRESA,TIPO,CODIGO,NEMOTECNICO)" _
            & "values('$EMPRESA$','*','$TIPO$','$TIPO$')"
        SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
        SQL = Replace(SQL, "$TIPO$", TipoInforme)
        cmd.CommandText = SQL
        cmd.ExecuteNonQuery()
    End If

    SQL = "delete gen_tabcod where empresa = '$EMPRESA$' and tipo = '$TIPO$' "
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$TIPO$", TipoInforme)
    cmd.CommandText = SQL
    cmd.ExecuteNonQuery()

    'INSERT DE LOS RESULTADOS DEL ARREGLO DE FORMULAS O CONCEPTOS ARREGLADO EN codigos en la tabla "GEN_TABCOD"
    For i = 0 To UBound(pStr)
        ' Empty slots, such as the empty tail of a 201-slot array, are skipped.
        If pStr(i) <> "" Then
            SQL = "insert into gen_tabcod (EMPRESA, Tipo, CODIGO, NEMOTECNICO) values('$EMPRESA$','$TIPO$','$FORMULA$','$FORMULA$')"
            SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
            SQL = Replace(SQL, "$TIPO$", TipoInforme)
            SQL = Replace(SQL, "$FORMULA$", Vb2Sql(Trim(pStr(i)), 8))
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()
        End If
    Next i
End Sub

''' <summary>
''' Splits pStr on commas and writes each name into successive lines of column iCol of report slot
''' iRpt. Field 0 gets gFormato, field 1 the name without its last four characters, and field 2 the
''' second-to-last character plus '1': 'Total (+)' has length 9, so field 1 is 'Total' and field 2
''' is '+1'. A name shorter than four characters gives Mid a negative length and throws.
''' </summary>
Public Sub ColumnDefUpdate(ByVal iRpt As Integer, ByVal iCol As Integer, ByVal pStr As String)
    Dim i As Integer
    Dim cNombre As String
    Dim j As Integer

    i = 0
    Do While Len(pStr) <> 0
        If InStr(pStr, ",") <> 0 Then
            cNombre = Mid(pStr, 1, InStr(pStr, ",") - 1)
            pStr = Mid(pStr, InStr(pStr, ",") + 1)
        Else
            cNombre = pStr
            pStr = ""
        End If
        RptCols(iRpt, iCol, i, 0) = gFormato
        RptCols(iRpt, iCol, i, 1) = Mid(cNombre, 1, Len(cNombre) - 4)
        RptCols(iRpt, iCol, i, 2) = (Mid(cNombre, Len(cNombre) - 1, 1)) + "1"
        i = i + 1
    Loop
End Sub

Public Function GetReportIdx(ByVal reportName As String) As Integer
    'ok, tengo que devolver el indice que tiene reportname en el RptCols
    '-------------------------------------------------------------------
    Dim i As Integer

    gFormato = reportName

    i = 0
    Do While i < UBound(RptCols)
        If UCase(RptCols(i, 0, 0, 0)) = UCase(reportName) Then
            Return i
        End If
        If UCase(RptCols(i, 0, 0, 0)) = "" Then
            Return i
        End If
        i = i + 1
    Loop
    Return -1

End Function

''' <summary>
''' Clears the column definitions, then reads the GEN_TABCOD rows whose Tipo is 'CFG.' plus the
''' assembly name, ordered by code, fills RptCols and returns the array itself. Each code must
''' contain a dot: the text before it is the report type stored in field 0, and a code without a dot
''' gives Mid a negative length and throws. A missing texto1 or texto2 comes back as '1' or
''' 'Titulo'.
''' </summary>
Public Function ColumnDefLoad()
    Dim i As Integer
    Dim j As Integer
    Dim cmd As New SqlCommand
    Dim cn As New SqlConnection
    Dim bquit, bfound As Boolean
    Dim iRpt, iCol As Integer
    Dim TipoAnt As String = ""

    Clean_Cols()


    cmd.CommandTimeout = gTimeOut
    cn.ConnectionString = gStrConexion
    cn.Open()
    cmd.Connection = cn
    Dim SQL As String
    SQL = "select codigo ,texto ,isnull(texto1,'1')as 'texto1', isnull(texto2,'Titulo') as 'texto2' , isnull(texto3,'') as 'texto3'from GEN_TABCOD where empresa = '$EMPRESA$' and tipo = '$ProgramName$' order by codigo"
    SQL = Replace(SQL, "$EMPRESA$", gEmpresa)
    SQL = Replace(SQL, "$ProgramName$", "CFG." & My.Application.Info.AssemblyName)
    cmd.CommandText = SQL
    oDataReaderArch = cmd.ExecuteReader
    bquit = False

    Do While oDataReaderArch.Read And Not bquit
        Dim Tipo As String
        Dim cTmp1 As String
        Dim LineFields As String
        Dim cTmp2 As String = Sql2Vb(oDataReaderArch("codigo"), 8)
        Tipo = Mid(cTmp2, 1, InStr(cTmp2, ".") - 1)

        j = 0
        bfound = False

        cTmp2 = Sql2Vb(oDataReaderArch("codigo"), 8)
        cTmp1 = Mid(cTmp2, 1, InStr(cTmp2, ".") + 3)
        LineFields = ""
        ' The rows of one Tipo are the lines of one report slot; the next Tipo starts the next
        ' slot at line 0.
        If i > 0 And Tipo <> TipoAnt Then
            iRpt += 1
            i = 0
        End If
        TipoAnt = Tipo


        cTmp2 = Sql2Vb(oDataReaderArch("codigo"), 8)
        If cTmp1 = Mid(cTmp2, 1, InStr(cTmp2, ".") + 3) Then ' caso en que por linea hay 2 columnas.
            ' Codes without '3323' are written to column j, which is 0 here, at line i. Codes
            ' containing it pick the column from the three characters after the dot, with C01 to
            ' C06 giving columns 0 to 5, and get a fixed title in field 3.
            If InStr(1, cTmp2, "3323") = 0 Then

                ' Rows with a blank texto write nothing but still advance the line counter below,
                ' which leaves an empty line in the report.
                If Len(Trim(oDataReaderArch("texto"))) <> 0 Then
                    RptCols(iRpt, j, i, 0) = Tipo
                    RptCols(iRpt, j, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                    RptCols(iRpt, j, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                    RptCols(iRpt, j, i, 3) = Sql2Vb(oDataReaderArch("texto2"), 8)
                    RptCols(iRpt, j, i, 4) = Sql2Vb(oDataReaderArch("texto3"), 8)
                End If
            Else
                If Len(Trim(oDataReaderArch("texto"))) <> 0 Then  'Cuando es el segundo caso doble columna
                    Dim TipoR As String
                    TipoR = (Mid(cTmp2, InStr(1, cTmp2, ".") + 1, 3))

                    If TipoR = "C01" Then
                        RptCols(iRpt, 0, i, 0) = Tipo
                        RptCols(iRpt, 0, i, 1) = (Sql2Vb(oDataReaderArch("texto"), 8))
                        RptCols(iRpt, 0, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 0, i, 3) = "Monto Total Semestre (Compras)"
                    ElseIf TipoR = "C02" Then
                        RptCols(iRpt, 1, i, 0) = Tipo
                        RptCols(iRpt, 1, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                        RptCols(iRpt, 1, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 1, i, 3) = "Total Semestre Iva Retenido"
                    ElseIf TipoR = "C03" Then
                        RptCols(iRpt, 2, i, 0) = Tipo
                        RptCols(iRpt, 2, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                        RptCols(iRpt, 2, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 2, i, 3) = "Monto Total Semestre (Ventas)"
                    ElseIf TipoR = "C04" Then
                        RptCols(iRpt, 3, i, 0) = Tipo
                        RptCols(iRpt, 3, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                        RptCols(iRpt, 3, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 3, i, 3) = "Total Semestre Iva NO Retenido"
                    ElseIf TipoR = "C05" Then
                        RptCols(iRpt, 4, i, 0) = Tipo
                        RptCols(iRpt, 4, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                        RptCols(iRpt, 4, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 4, i, 3) = "Monto Total Semestre IVA NC (Compras)"
                    ElseIf TipoR = "C06" Then
                        RptCols(iRpt, 5, i, 0) = Tipo
                        RptCols(iRpt, 5, i, 1) = Sql2Vb(oDataReaderArch("texto"), 8)
                        RptCols(iRpt, 5, i, 2) = Sql2Vb(oDataReaderArch("texto1"), 8)
                        RptCols(iRpt, 5, i, 3) = "Monto Total Semestre IVA NC (Ventas))"
                    End If
                    RptCols(iRpt, j, i, 4) = Sql2Vb(oDataReaderArch("texto3"), 8)
                End If
            End If

            i = i + 1 'Linea del reporte
        Else
            bquit = True ' no estoy seguro que esto se ejecute algun dia
        End If
    Loop
    oDataReaderArch.Close()
    Return RptCols
End Function

''' <summary>
''' Blanks fields 0-3 of columns 0-19 in report slots 0-199 through Clean_Col.
''' </summary>
Private Sub Clean_Cols()
    Dim i As Integer
    Dim j As Integer

    For j = 0 To UBound(RptCols) - 1

        For i = 0 To 19
            Clean_Col(j, i)
        Next i

    Next j

End Sub

''' <summary>
''' Clears lines from 0 until it reaches one whose field 0 is empty or has done ten lines, so it
''' relies on lines being filled contiguously from 0; field 4 is not touched. Len of an unset Object
''' element is 0, so an empty slot stops the loop at once.
''' </summary>
Private Sub Clean_Col(ByVal iRpt As Integer, ByVal iCol As Integer)
    Dim i As Integer

    i = 0
    Do While Len(RptCols(iRpt, iCol, i, 0)) <> 0 And i < 10
        RptCols(iRpt, iCol, i, 0) = ""
        RptCols(iRpt, iCol, i, 1) = ""
        RptCols(iRpt, iCol, i, 2) = ""
        RptCols(iRpt, iCol, i, 3) = ""
        i += 1
    Loop

End Sub
#End Region


End Class
