Imports flexygo.xml.ResultProvider
Imports WIntegracionCore

''' <summary>
''' Reads a query definition from an XML file, fills a CResultProvider with it and opens
''' frmAssistance on it, returning the row the form reports as selected. Parametros and Valores must
''' be filled before F8 is called.
''' </summary>
Public Class CtrlF8
    ''' <summary>
    ''' Row 1 holds the upper-cased placeholder and row 2 its replacement; row 0 is never used.
    ''' Column i is the i-th call to AddParametro.
    ''' </summary>
    Public Parametros(,) As String
    ''' <summary>
    ''' Row 1 holds the upper-cased column name, row 2 the single value (BF8) or lower bound (SE),
    ''' and row 3 the upper bound; row 0 is unused.
    ''' </summary>
    Public Valores(,) As String
    Public sConexionGL As SqlClient.SqlConnection
    Public iIcono As Icon
    Public Tipo As String = "F8"
    Public oRowSelEspecifica As DataTable
    Public MsgShowWindow As Boolean = True
    Public MsgError As String = ""
    ''' <summary>
    ''' ReDim Preserve may only grow the last dimension, which is why each entry is a column of the
    ''' array and not a row.
    ''' </summary>
    Public Sub AddParametro(ByVal sCampo As String, ByVal sValor As String)
        If IsNothing(Parametros) Then
            ReDim Parametros(2, 0)
            ' The key is upper-cased, but F8 replaces case-sensitively, so placeholders in the
            ' SELECT text must be in upper case; AddParametro("@cli", "001") replaces only @CLI.
            Parametros(1, 0) = UCase(sCampo)
            Parametros(2, 0) = sValor
        Else
            Dim i As Integer
            i = UBound(Parametros, 2) + 1
            ReDim Preserve Parametros(2, i)
            Parametros(1, i) = UCase(sCampo)
            Parametros(2, i) = sValor
        End If
    End Sub

    ''' <summary>
    ''' sValor1 matters only in SE mode, where it is the upper bound; in BF8 mode only sValor is
    ''' used.
    ''' </summary>
    Public Sub AddValores(ByVal sCampo As String, ByVal sValor As String, Optional ByVal sValor1 As String = "")
        If IsNothing(Valores) Then
            ReDim Valores(3, 0)
            Valores(1, 0) = UCase(sCampo)
            Valores(2, 0) = sValor
            Valores(3, 0) = sValor1
        Else
            Dim i As Integer
            i = UBound(Valores, 2) + 1
            ReDim Preserve Valores(3, i)
            Valores(1, i) = UCase(sCampo)
            Valores(2, i) = sValor
            Valores(3, i) = sValor1
        End If
    End Sub

    ''' <summary>
    ''' Loads &lt;sSistema&gt;.xml from the application folder and takes the node sSistema/sSqlName;
    ''' a missing file or node throws before any form is shown.
    ''' </summary>
    Public Function F8(ByVal sSistema As String, ByVal sSqlName As String) As DataRow
        Dim rtn As DataRow

        Dim sSqlCadena As String
        Dim ic As Integer
        Dim sTitulo As String
        Dim sNameColumn As String
        Dim iLon As Integer
        Dim sSource As String
        Dim bKey As Boolean
        Dim sType As String
        Dim sAlign As String
        Dim bVisible As Boolean
        Dim bParam As Boolean
        Dim bVisibleParam As Boolean
        Dim bcValor As Boolean
        Dim rXml As Xml.XmlDocument
        Dim rNod As Xml.XmlNode
        Dim rNods As Xml.XmlNodeList
        Dim dato As New CResultProvider
        Dim vData As IResultProvider
        Dim iPaginar As Integer
        Dim sClavePagina As String
        Dim Estilo As String
        Dim sNodeData As Xml.XmlNode
        Dim sColumnValor As String = ""
        Dim sColumnValor1 As String = ""
        Dim sColumnValor2 As String = ""
        Dim bParamMAYORNUMBER As Boolean = False
        Dim bParamMENORNUMBER As Boolean = False
        Dim bParamIGUALNUMBER As Boolean = False

        dato.SetConnectionParams(sConexionGL)
        rXml = New Xml.XmlDocument
        rXml.XmlResolver = Nothing
        rXml.Load(My.Application.Info.DirectoryPath & "\" & sSistema & ".xml")
        rNod = rXml.SelectSingleNode(sSistema & "/" & sSqlName)
        vData = dato
        vData.Tipo = Tipo
        sTitulo = rNod.SelectSingleNode("TITLE").InnerText
        sSqlCadena = rNod.SelectSingleNode("SELECT").InnerText
        ' Paging is on only when PAGINACION/PAGINA exists, and then PAGINACION/CLAVE must exist
        ' too.
        If Not IsNothing(rNod.SelectSingleNode("PAGINACION/PAGINA")) Then
            iPaginar = CInt(rNod.SelectSingleNode("PAGINACION/PAGINA").InnerText)
            sClavePagina = rNod.SelectSingleNode("PAGINACION/CLAVE").InnerText
        Else
            iPaginar = 0
            sClavePagina = ""
        End If

        Estilo = "ESTANDAR"
        If Not IsNothing(rNod.SelectSingleNode("ESTILO")) Then
            Estilo = rNod.SelectSingleNode("ESTILO").InnerText
            ' Only ESTANDAR and CLARO are accepted; anything else falls back to ESTANDAR.
            If Estilo <> "ESTANDAR" And Estilo <> "CLARO" Then Estilo = "ESTANDAR"
        End If
        rNods = rNod.SelectNodes("COLUMN")
        ' Placeholders are replaced in the order they were added, so a later replacement also sees
        ' text put in by an earlier one.
        If Not IsNothing(Parametros) Then
            For ic = 0 To UBound(Parametros, 2)
                sSqlCadena = Replace(sSqlCadena, Parametros(1, ic), Parametros(2, ic))
            Next
        End If
        ' Turns escaped angle brackets, in either case, back into < and > after substitution, so
        ' comparisons can be written escaped in the XML.
        sSqlCadena = Replace(sSqlCadena, "&lt;", "<")
        sSqlCadena = Replace(sSqlCadena, "&LT;", "<")
        sSqlCadena = Replace(sSqlCadena, "&gt;", ">")
        sSqlCadena = Replace(sSqlCadena, "&GT;", ">")
        ' SetSqlCommand resets the provider, so it has to run before the columns are added below.
        vData.SetSqlCommand(sSqlCadena)
        For Each sNodeData In rNods
            sColumnValor = ""
            sColumnValor1 = ""
            sColumnValor2 = ""

            sNameColumn = sNodeData.SelectSingleNode("NAME").InnerText
            ' Every COLUMN must have all these child elements, including LENGHT spelled as shown.
            ' A missing element yields Nothing and the InnerText read throws, and CBool needs text
            ' such as TRUE or FALSE.
            iLon = CInt(sNodeData.SelectSingleNode("LENGHT").InnerText)
            sSource = sNodeData.SelectSingleNode("SOURCE").InnerText
            bKey = CBool(sNodeData.SelectSingleNode("KEY").InnerText)
            sType = sNodeData.SelectSingleNode("TIPO").InnerText
            sAlign = sNodeData.SelectSingleNode("ALIGNMENT").InnerText
            bVisible = CBool(sNodeData.SelectSingleNode("VISIBLE").InnerText)
            bParam = CBool(sNodeData.SelectSingleNode("PARAM").InnerText)
            bVisibleParam = CBool(sNodeData.SelectSingleNode("VISIBLEPARAM").InnerText)
            ' IIf evaluates both arguments, so LIKEPARAM is read, and must exist, even in BF8
            ' mode, where the result is always False.
            bcValor = CBool(IIf(Tipo = "BF8", "FALSE", sNodeData.SelectSingleNode("LIKEPARAM").InnerText))

            'Valores
            If Not IsNothing(Valores) Then
                ' Names match in any case, and if several Valores entries share a name, the last
                ' one wins; modes other than BF8 and SE pass no values.
                For ic = 0 To UBound(Valores, 2)
                    If UCase(sNameColumn) = UCase(Valores(1, ic)) Then
                        If Tipo = "BF8" Then
                            sColumnValor = Valores(2, ic)
                        End If
                        If Tipo = "SE" Then
                            sColumnValor1 = Valores(2, ic)
                            sColumnValor2 = Valores(3, ic)
                        End If
                    End If
                Next
            End If
            bParamMAYORNUMBER = CBool(sNodeData.SelectSingleNode("MAYORNUMBERPARAM").InnerText)
            bParamMENORNUMBER = CBool(sNodeData.SelectSingleNode("MENORNUMBERPARAM").InnerText)
            bParamIGUALNUMBER = CBool(sNodeData.SelectSingleNode("IGUALNUMBERPARAM").InnerText)
            vData.AddColumn(sNameColumn, iLon, sSource, bKey, sType, sAlign, bVisible, bParam, bVisibleParam, bcValor, sColumnValor, sColumnValor1, sColumnValor2, bParamMAYORNUMBER, bParamMENORNUMBER, bParamIGUALNUMBER)
        Next

        ' BF8 runs the query through Consultar without showing the form. Other modes show it
        ' modally with paging, style and an initial ClaveAnterior of '', which GetResult puts into
        ' the first page condition as clave > ''.
        Dim f As frmAssistance
        f = New frmAssistance
        With f
            .Tipo = Tipo
            .SetForm(vData, sTitulo, False, ";")
            .Icon = iIcono
            .MsgShowWindow = Me.MsgShowWindow
            If Tipo = "BF8" Then
                .Consultar()
            Else
                .Paginar = iPaginar
                .ClavePagina = sClavePagina
                .ClaveAnterior = "''"
                .EstiloGrilla = Estilo
                .ShowDialog()
            End If

            Me.MsgError = .MsgError
            ' Only SE mode exposes the form's specific selection through oRowSelEspecifica.
            If Tipo = "SE" Then
                oRowSelEspecifica = New DataTable
                oRowSelEspecifica = .oRowSelEspecifica
            End If
            rtn = .oRowSel
        End With
        ' oRowSel has already been read into rtn, so it is returned after the form is disposed.
        f.Dispose()
        Return rtn
    End Function
End Class
