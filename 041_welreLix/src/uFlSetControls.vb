Imports welreLix.valsaVik.valsaVik
Imports welreLix.valsaVik
Imports System.Windows.Forms

''' <summary>
''' Shared helpers that fill list views and list controls from the first table of a DataSet.
''' </summary>
Public Class uFlSetControls

#Region "Listas multiples"
    ''' <summary>
    ''' Esta rutina es generica para listas multi columnas.
    ''' </summary>
    ''' <param name="oDs">Dataset con los datos a cargar en la Lista.</param>
    ''' <param name="lstLista">Objeto Lista, tipico Listview.</param>
    ''' <param name="sLstFields">Lista con los campos a colocar en la lista, si se omite toma todos los campos en el resultset (*). Separador?</param>
    ''' <param name="sLstHeaders">Lista con las descripciones a colocar en los headers de la lista. Lleva en la descricpicion un ':' con el ancho
    ''' que se le desee colocar, si se omite asumira el ancho de la columna en la pantalla, no del dato! Separador?</param>
    ''' <param name="aSelection">Si sobredefine el sLstFiels, se toman los campos en este array. Separador?</param>
    ''' <remarks></remarks>
    Public Shared Sub LoadListView(ByRef oDs As DataSet, ByRef lstLista As ListView, _
                Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", _
                Optional ByRef aSelection As Array = Nothing, _
                Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")

        Dim aHeaders() As String = Nothing
        Dim aHeaders2() As String
        Dim aColsHeader() As Integer

        ' Only one option should be selected:
        Dim bSetFieldsHeaders As Boolean = False
        Dim halign As New HorizontalAlignment
        halign = HorizontalAlignment.Center
        Dim sColsFields() As String = Nothing

        Dim numFields As Integer
        Dim sRowData() As String
        Dim x As Integer
        Dim bInData As Boolean
        Dim rRow As DataRow
        Dim item As ListViewItem

        ' An empty first table clears the list's columns and items and returns before any column
        ' setup, so the list ends up blank rather than keeping its old headers.
        If oDs.Tables(0).Rows.Count = 0 Then
            lstLista.Clear()
            Exit Sub
        End If


        ' Get the list pointer:
        With lstLista

            .Columns.Clear()
            .Items.Clear()
            .View = View.Details
            .FullRowSelect = True
            .CheckBoxes = IsChecks

            '-- Determino si se ingres encabezados o no
            If sLstFields.Trim.Length > 0 Then
                bSetFieldsHeaders = True
                ' Column count follows the headers, not the fields, so sLstHeaders and sLstFields
                ' must hold the same number of entries with the same separator.
                aHeaders = Split(sLstHeaders, sSep)
                ReDim aColsHeader(aHeaders.GetUpperBound(0))
                sColsFields = Split(sLstFields, sSep)

                numFields = aHeaders.Length
            Else
                numFields = 0
            End If

            If bSetFieldsHeaders Then
                For Each sColHeader As String In aHeaders
                    Dim bHasWidth As Integer = -2 ' Autosize to column header width
                    Dim sCol As String = sColHeader
                    '-- Determino si hay ancho asignado para el encabezado en el formato COLUMNA:ANCHO
                    If sColHeader.IndexOf(":") >= 0 Then
                        aHeaders2 = Split(sColHeader, ":")
                        sCol = aHeaders2(0)
                        ' A header written as "Name:Width" takes the number after the colon as its
                        ' pixel width, and CInt throws if that text is not numeric. Otherwise -2
                        ' sizes the column to its header text.
                        bHasWidth = CInt(aHeaders2(1))
                    End If
                    .Columns.Add(sCol, bHasWidth, halign)
                Next
            Else
                For Each oCols As DataColumn In oDs.Tables(0).Columns
                    .Columns.Add(oCols.ColumnName, -2, halign)
                Next

            End If

            ReDim sRowData(1) ' Io'll asume here 1 as wildcard
            If numFields = 0 Then numFields = oDs.Tables(0).Columns.Count
            ' The row buffer holds one slot per column, for example four headers give sRowData(3).
            If sRowData.GetUpperBound(0) < numFields Then ReDim sRowData(numFields - 1)
            x = 0

            For Each rRow In oDs.Tables(0).Rows
                ' Check if this row is selected
                If aSelection Is Nothing Then
                    bInData = True
                Else
                    ' aSelection holds zero-based row positions in the table. x counts every row,
                    ' whether or not it is shown.
                    bInData = (Array.IndexOf(aSelection, x) >= 0)
                End If

                ' Add to the list only if return TRUE:
                If bInData Then
                    ' Copy column values from the datarow to the array:
                    CopyValues(sRowData, rRow, sColsFields, bSetFieldsHeaders)
                    ' Add it to the list:
                    item = New ListViewItem(sRowData(0))
                    ' The first value is the item text and the rest become subitems in column
                    ' order.
                    For y As Integer = 1 To sRowData.GetUpperBound(0)
                        item.SubItems.Add(sRowData(y))
                    Next
                    .Items.Add(item)
                End If
                x += 1
            Next
        End With

    End Sub

    Public Shared Sub LoadListView(ByRef oDs As DataSet, ByRef lstLista As ListView, ByRef colColumns As ArrayList, _
                Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", _
                Optional ByRef aSelection As Array = Nothing, _
                Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")

    End Sub

#End Region

    ' Populate a combo
    Public Shared Sub LoadListControl(ByRef ctlList As ListControl, oData As DataSet, Optional ByVal sCodDefault As String = "", _
                                      Optional ByVal sDescrDefault As String = "", _
                                      Optional ByVal sCodigo As String = "", Optional ByVal sDesc As String = "")
        Dim oDataRows As DataRow
        Dim colList As ArrayList
        Dim sCodTmp As String
        Dim sDescrTmp As String
        Dim bIsDefault As Boolean

        ' The columns read for each item's code and description.
        If sCodigo.Trim.Length = 0 Then sCodigo = "Codigo"
        If sDesc.Trim.Length = 0 Then sDesc = "Descripcion"

        colList = New ArrayList

        ' With no DataSet the control is left as it was.
        If oData Is Nothing Then Exit Sub

        With oData
            bIsDefault = False
            For Each oDataRows In .Tables(0).Rows
                'Fill collection:
                sCodTmp = oDataRows(sCodigo)
                sDescrTmp = sCodTmp
                If Not oDataRows(sDesc) Is System.DBNull.Value Then sDescrTmp = oDataRows(sDesc)
                ' A row whose code equals the default, ignoring case, is skipped, so the default
                ' appears only once, at the top, with sDescrDefault as its text.
                If sCodDefault.ToUpper = sCodTmp.ToUpper Then
                    bIsDefault = True
                Else
                    colList.Add(New welreLix.valsaVik.cCodDesc(sCodTmp, sDescrTmp))
                End If
            Next
            'If there is a default value (new item), add it:
            If sCodDefault.Trim.Length > 0 Then
                colList.Insert(0, New welreLix.valsaVik.cCodDesc(sCodDefault, sDescrDefault))
            End If
        End With

        'load control:
        If oData.Tables(0).Rows.Count > 0 Or sCodDefault.Trim.Length > 0 Then
            With ctlList
                .DataSource = colList
                .ValueMember = "Codigo"
                .DisplayMember = "Descripcion"
            End With
        End If
    End Sub

    Public Shared Sub ResetListControl(ByRef ctlList As ListControl, Optional ByVal Disp As Boolean = False)
        With ctlList
            If Disp Then
                .Dispose()
            End If
            If Not .DataSource Is Nothing Then
                Dim colLst As ArrayList
                ' The data source is cast to ArrayList, as set by LoadListControl. Any other
                ' source type fails the cast.
                colLst = .DataSource
                ' The list is cleared in place, so any other holder of the same list sees it
                ' empty.
                If Not colLst Is Nothing Then colLst.Clear()
                colLst = Nothing
            End If
            .ValueMember = ""
            .DisplayMember = ""
            .DataSource = Nothing
        End With
    End Sub

End Class
