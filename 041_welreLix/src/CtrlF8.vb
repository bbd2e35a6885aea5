Imports System.Xml
''' <summary>
''' Parametros is a 2-D array whose second dimension indexes the entries: slot 1 holds the
''' upper-cased placeholder name and slot 2 its replacement text, while slot 0 of the first
''' dimension is left empty.
''' </summary>
Public Class CtrlF8


    Public Parametros(,) As String
    ''' <summary>
    ''' Valores uses the same layout as Parametros, with slot 1 holding the upper-cased column name,
    ''' slot 2 the value and slot 3 a second value that only the "SE" path reads.
    ''' </summary>
    Public Valores(,) As String
    Public sConexionGL As SqlClient.SqlConnection
    Public iIcono As System.Drawing.Icon
    ''' <summary>
    ''' Tipo chooses the path Mostrar takes: "BF8" queries without showing the dialog, "SE" uses the
    ''' SE form and every other value shows the standard dialog.
    ''' </summary>
    Public Tipo As String = "F8"
    ''' <summary>
    ''' Only filled by Mostrar when Tipo is "SE".
    ''' </summary>
    Public oRowSelEspecifica As DataTable
    Public MsgShowWindow As Boolean = True
    Public MsgError As String = ""

    ''' <summary>
    ''' Appends one placeholder/value pair and creates the array on the first call; duplicates are
    ''' kept, and Mostrar applies the replacements in the order they were added.
    ''' </summary>
    Public Sub AddParametro(ByVal sCampo As String, ByVal sValor As String)

        If IsNothing(Parametros) Then

            ReDim Parametros(2, 0)
            Parametros(1, 0) = UCase(sCampo)
            Parametros(2, 0) = sValor

        Else

            Dim iPos As Integer

            iPos = UBound(Parametros, 2) + 1

            ' ReDim Preserve can only grow the last dimension, which is why entries are counted
            ' along dimension 2 rather than dimension 1.
            ReDim Preserve Parametros(2, iPos)
            Parametros(1, iPos) = UCase(sCampo)
            Parametros(2, iPos) = sValor

        End If

    End Sub

    ''' <summary>
    ''' Appends one column/value entry the same way AddParametro does, and sValor1 defaults to an
    ''' empty string.
    ''' </summary>
    Public Sub AddValores(ByVal sCampo As String, ByVal sValor As String, Optional ByVal sValor1 As String = "")

        If IsNothing(Valores) Then

            ReDim Valores(3, 0)
            Valores(1, 0) = UCase(sCampo)
            Valores(2, 0) = sValor
            Valores(3, 0) = sValor1

        Else

            Dim iPos As Integer

            ' With three entries already stored, UBound is 2, so the new entry goes at index 3.
            iPos = UBound(Valores, 2) + 1

            ReDim Preserve Valores(3, iPos)
            Valores(1, iPos) = UCase(sCampo)
            Valores(2, iPos) = sValor
            Valores(3, iPos) = sValor1

        End If

    End Sub

    ''' <summary>
    ''' Loads the query definition from the XML file, fills a CResultProvider with the final SQL and
    ''' one column entry per COLUMN node, then hands it to an assistance form and returns that
    ''' form's selected row.
    ''' </summary>
    Public Function Mostrar(ByVal sSistema As String, ByVal sSqlName As String) As DataRow

        Dim DataResult As New CResultProvider

        Dim oFormFullScreen As solreNex.frmAssistance
        Dim oFormFullScreenSE As solreNex.frmAssistanceSE

        Dim i As Integer

        Dim oFa As solreNex.frmAssistance
        Dim oFase As solreNex.frmAssistanceSE

        Dim sClave As String
        Dim xDoc As XmlDocument

        Dim xNode As XmlNode
        Dim xNodes As XmlNodeList

        Dim bOrdenar As Boolean

        Dim iPagina As Integer

        Dim sTitulo As String = ""
        Dim sSQL As String = ""

        Dim sColName As String = ""
        Dim sColLenght As Integer = 0
        Dim sColValueSource As String = ""
        Dim bColIsKey As Boolean
        Dim sColTipoDato As String
        Dim sColAlineacion As String
        Dim bColVisible As Boolean
        Dim bColParam As Boolean
        Dim bColVisibleParam As Boolean
        Dim bColLikeParam As Boolean


        Dim sColValue As String = ""

        Dim sColValueSE As String = ""
        Dim sColValueDSCSE As String = ""
        Dim sColOtherNameSE As String = ""

        Dim bMayor As Boolean = False
        Dim bMenor As Boolean = False
        Dim bIgual As Boolean = False

        Dim bFullScreenSE As Boolean = False

        Dim sEstiloGrilla As String

        xDoc = New XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities while loading.
        xDoc.XmlResolver = Nothing

        DataResult.SetConnectionParams(sConexionGL)

        ' The file must be named after sSistema and sit in the application directory.
        xDoc.Load(My.Application.Info.DirectoryPath & "\" & sSistema & ".xml")

        ' Both the sSistema/sSqlName node and its TITLE and SELECT children must exist, otherwise
        ' the reads below throw.
        xNode = xDoc.SelectSingleNode(sSistema & "/" & sSqlName)

        'INICIALIZAR OBJETO CENTRALIZADOR DE INFORMACION

        Dim DataSourcesLP As solreNex.IResultProvider

        DataSourcesLP = DataResult

        DataSourcesLP.Tipo = Tipo

        sTitulo = xNode.SelectSingleNode("TITLE").InnerText
        sSQL = xNode.SelectSingleNode("SELECT").InnerText

        If Not IsNothing(xNode.SelectSingleNode("ORDENAMIENTO")) Then
            ' The text is converted to Boolean implicitly, so it must be convertible text such as
            ' "True" or "False".
            bOrdenar = xNode.SelectSingleNode("ORDENAMIENTO").InnerText
        End If

        ' When PAGINA is present, CLAVE must be present too; without paging the page size is 0 and
        ' the key is empty.
        If Not IsNothing(xNode.SelectSingleNode("PAGINACION/PAGINA")) Then
            iPagina = xNode.SelectSingleNode("PAGINACION/PAGINA").InnerText
            sClave = xNode.SelectSingleNode("PAGINACION/CLAVE").InnerText
        Else
            iPagina = 0
            sClave = ""
        End If

        sEstiloGrilla = "ESTANDAR"
        If Not IsNothing(xNode.SelectSingleNode("ESTILO")) Then
            sEstiloGrilla = xNode.SelectSingleNode("ESTILO").InnerText

            ' Any other style, for example "OSCURO", falls back to "ESTANDAR".
            If sEstiloGrilla <> "ESTANDAR" And sEstiloGrilla <> "CLARO" Then
                sEstiloGrilla = "ESTANDAR"
            End If
        End If

        ' The column list is captured here because xNode is reused as the loop variable below.
        xNodes = xNode.SelectNodes("COLUMN")
        'se reemplazan los parámetros con su valor correspondiente

        If Not IsNothing(Parametros) Then
            For i = 0 To UBound(Parametros, 2)

                ' Each placeholder is replaced wherever it occurs in the SELECT text, in the order
                ' the pairs were added.
                sSQL = Replace(sSQL, Parametros(1, i), Parametros(2, i))

            Next
        End If

        ' These replacements run after the parameter substitution, so escaped angle brackets left
        ' in the SELECT text or in parameter values become real comparison operators.
        sSQL = Replace(sSQL, "&lt;", "<")
        sSQL = Replace(sSQL, "&LT;", "<")
        sSQL = Replace(sSQL, "&gt;", ">")
        sSQL = Replace(sSQL, "&GT;", ">")
        DataSourcesLP.SetSqlCommand(sSQL)


        'se obtienen las columnas
        For Each xNode In xNodes

            'Inicializar Variables de columnas
            sColValue = ""
            ' The values are reset for each column so a match from the previous column does not
            ' carry over.
            sColValueSE = ""
            sColValueDSCSE = ""

            sColName = xNode.SelectSingleNode("NAME").InnerText
            ' The element name LENGHT must match the XML exactly, and its text must convert to
            ' Integer.
            sColLenght = xNode.SelectSingleNode("LENGHT").InnerText
            sColValueSource = xNode.SelectSingleNode("SOURCE").InnerText
            bColIsKey = xNode.SelectSingleNode("KEY").InnerText
            sColTipoDato = xNode.SelectSingleNode("TIPO").InnerText
            sColAlineacion = xNode.SelectSingleNode("ALIGNMENT").InnerText

            bColVisible = xNode.SelectSingleNode("VISIBLE").InnerText
            bColParam = xNode.SelectSingleNode("PARAM").InnerText
            bColVisibleParam = xNode.SelectSingleNode("VISIBLEPARAM").InnerText
            ' IIf evaluates both branches, so the LIKEPARAM element must exist even when Tipo is
            ' "BF8", even though it is then forced to False.
            bColLikeParam = IIf(Tipo = "BF8", "FALSE", xNode.SelectSingleNode("LIKEPARAM").InnerText)

            ''Valor para BF8 , SE , FullScreen
            If Not IsNothing(Valores) Then

                ' Column names are compared case-insensitively; if several entries match, the last
                ' one wins, and for types other than "BF8" and "SE" no value is taken.
                For i = 0 To UBound(Valores, 2)

                    If UCase(sColName) = UCase(Valores(1, i)) Then

                        If Tipo = "BF8" Then
                            sColValue = Valores(2, i)
                        End If

                        If Tipo = "SE" Then
                            sColValueSE = Valores(2, i)
                            sColValueDSCSE = Valores(3, i)
                        End If
                    End If

                Next

            End If

            ' The three numeric-comparison flags are required elements on every column.
            bMayor = xNode.SelectSingleNode("MAYORNUMBERPARAM").InnerText
            bMenor = xNode.SelectSingleNode("MENORNUMBERPARAM").InnerText
            bIgual = xNode.SelectSingleNode("IGUALNUMBERPARAM").InnerText

            ' The arguments are positional, so their order must match the order AddColumn
            ' declares.
            DataSourcesLP.AddColumn(sColName, sColLenght, sColValueSource, bColIsKey, sColTipoDato, sColAlineacion, bColVisible, bColParam, bColVisibleParam, bColLikeParam, sColValue, sColValueSE, sColValueDSCSE, bMayor, bMenor, bIgual)

        Next

        'crear Formulario para devolver al cliente    

        If Tipo <> "SE" Then

            'inicializar formulario
            oFa = New solreNex.frmAssistance

            ' oFa and oFormFullScreen point to the same form instance.
            oFormFullScreen = oFa

            oFormFullScreen.Tipo = Tipo

            oFormFullScreen.SetForm(DataSourcesLP, sTitulo, False, ";")

            oFa.Icon = iIcono

            oFormFullScreen.MsgShowWindow = MsgShowWindow

            ' For "BF8" the form runs its query without being shown; otherwise the paging, style
            ' and sort settings are applied before the modal dialog opens.
            If Tipo = "BF8" Then
                'ordenar
                oFormFullScreen.Consultar()
            Else
                oFormFullScreen.Paginar = iPagina
                oFormFullScreen.ClavePagina = sClave
                oFormFullScreen.ClaveAnterior = "''"
                oFormFullScreen.EstiloGrilla = sEstiloGrilla

                If bOrdenar Then
                    oFormFullScreen.HabilitaSortGrid()
                End If

                oFormFullScreen.ShowDialog()
            End If

            MsgError = oFormFullScreen.MsgError
            If Tipo = "SE" Then
                oRowSelEspecifica = New DataTable
                oRowSelEspecifica = oFormFullScreen.oRowSelEspecifica
            End If
            ' The selected row is read before Dispose so it is still available to return.
            Dim oRowRes As DataRow = oFormFullScreen.oRowSel
            oFa.Dispose()
            Return oRowRes

        Else


            ' The SE form receives bFullScreenSE, which stays False.
            oFaSE = New solreNex.frmAssistanceSE


            oFormFullScreenSE = oFaSE

            oFormFullScreenSE.Tipo = Tipo

            oFormFullScreenSE.SetForm(DataSourcesLP, sTitulo, bFullScreenSE, ";")

            oFaSE.Icon = iIcono

            oFormFullScreenSE.MsgShowWindow = MsgShowWindow

            If Tipo = "BF8" Then
                'ordenar
                oFormFullScreenSE.Consultar()
            Else
                oFormFullScreenSE.Paginar = iPagina
                oFormFullScreenSE.ClavePagina = sClave
                oFormFullScreenSE.ClaveAnterior = "''"
                oFormFullScreenSE.EstiloGrilla = sEstiloGrilla

                If bOrdenar Then
                    oFormFullScreenSE.HabilitaSortGrid()
                End If

                oFormFullScreenSE.ShowDialog()
            End If

            MsgError = oFormFullScreenSE.MsgError
            If Tipo = "SE" Then
                ' The new DataTable is replaced right away by the form's own table.
                oRowSelEspecifica = New DataTable
                oRowSelEspecifica = oFormFullScreenSE.oRowSelEspecifica
            End If

            Dim oRowRes As DataRow = oFormFullScreenSE.oRowSel
            ' Only the form is disposed; the returned row is not.
            oFaSE.Dispose()
            Return oRowRes

        End If

    End Function

End Class
