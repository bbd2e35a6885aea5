' Builds an in-memory DataTable column by column, binds it to an UltraGrid, fills it with rows,
' and then finds rows by a composite key. PropiedadesGrid adds each column through
' TypesTablePropiedades and records which column indexes form the key. GridADD collects cell
' values that GridAddRow writes as one row, and GridAddDatatable imports whole rows. After the
' rows are in, TypesTableADD adds and fills a hidden key column, makes it the primary key, and
' loads the error XML that TError reads.
Imports System.Xml
Public Class GridInfra
    ''' <summary>
    ''' Shared by every method. It is created on the first column and reset only by GridClear.
    ''' </summary>
    Private tblTypes As DataTable = Nothing
    ''' <summary>
    ''' Holds the values for the next row. Each GridADD call adds one slot.
    ''' </summary>
    Dim Arre As String()
    ''' <summary>
    ''' keys and skeys run in parallel: keys(i) is the column at index skeys(i). When keys(0) is
    ''' Nothing, no key was marked, and every key-based method checks for this.
    ''' </summary>
    Dim keys(0) As DataColumn
    Dim skeys(0) As Integer
    Dim DocXml As XmlDocument

    ''' <summary>
    ''' Each call rebinds DataSource so the grid shows the new column, so IdColumn must be the index
    ''' of the column just added. A width of 0 hides the column. An Align value other than center,
    ''' left, right or empty leaves the alignment unchanged.
    ''' </summary>
    Public Sub PropiedadesGrid(UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid, IdColumn As Integer, title As String, titleBD As String, Type As Windows.Forms.Control, TypeDato As Type, width As Integer, Key As Boolean, Optional Align As String = "", Optional bReadonly As Boolean = True)
        UltraGrid1.DisplayLayout.Bands(0).Override.CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        TypesTablePropiedades(titleBD, TypeDato)
        tblTypes.Columns(IdColumn).Caption = title
        'Key
        If Key Then
            ' The first key fills slot 0. Each later key grows both arrays by one, sized from
            ' skeys so they keep the same length. For example, keys at columns 0 and 2 give skeys
            ' = {0, 2}.
            If Not IsNothing(keys(0)) Then
                ReDim Preserve keys(UBound(skeys) + 1)
                ReDim Preserve skeys(UBound(skeys) + 1)
            End If
            keys(UBound(skeys)) = tblTypes.Columns(IdColumn)
            skeys(UBound(skeys)) = IdColumn
        End If
        UltraGrid1.DataSource = tblTypes
        With UltraGrid1.DisplayLayout.Bands(0).Columns
            .Item(IdColumn).Width = width
            .Item(IdColumn).EditorControl = Type
            If width = 0 Then
                .Item(IdColumn).Hidden = True
            End If
            Select Case UCase(Align)
                Case "CENTER"
                    .Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
                Case "LEFT"
                    .Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
                Case "RIGHT"
                    .Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case ""
                    .Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Default
            End Select

            If bReadonly Then
                .Item(IdColumn).CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            Else
                .Item(IdColumn).CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit
            End If
        End With
    End Sub
    Public Sub TypesTablePropiedades(Title As String, Type As Type)
        If IsNothing(tblTypes) Then
            tblTypes = New DataTable("tblTypes")
        End If
        ' Adding a column whose name is already in the table throws.
        tblTypes.Columns.Add(Title, Type)
    End Sub
    Public Sub GridNew()
        Arre = Nothing
    End Sub
    ''' <summary>
    ''' This is a full reset, so the next PropiedadesGrid call starts a new table and a new key
    ''' list.
    ''' </summary>
    Public Sub GridClear()
        Arre = Nothing
        tblTypes = Nothing
        ReDim keys(0)
        ReDim skeys(0)
    End Sub
    Public Sub GridAddRow()
        ' Values are matched to columns by position. Arre is not cleared here, so GridNew must run
        ' before the next row, or its values are added after the old ones.
        tblTypes.Rows.Add(Arre)
    End Sub
    Public Sub GridADD(dato As String)
        If IsNothing(Arre) Then
            ReDim Preserve Arre(0)
        Else
            ' Using Length as the new upper bound adds exactly one slot: with 2 values, Length
            ' becomes 3 and the new value goes to index 2.
            ReDim Preserve Arre(Arre.Length)
        End If
        Arre(Arre.Length - 1) = dato
    End Sub
    Public Sub GridAddDatatable(dt As DataTable, tipo As String)
        If tipo = "SE" Then
            ' With tipo "SE", column 0 gets the default "FALSE". seleccionData checks this column
            ' for "True" to find checked rows.
            tblTypes.Columns.Item(0).DefaultValue = "FALSE"
        End If
        For Each row As DataRow In dt.Rows
            tblTypes.ImportRow(row)
        Next
    End Sub

    ''' <summary>
    ''' When a key was marked, this adds the hidden IDULTRAGRID_KEY column as the last grid column,
    ''' fills it for every row, and makes it the primary key. Its default, "KEYULTRAGRID", is the
    ''' value AddNewKey later looks for.
    ''' </summary>
    Public ReadOnly Property TypesTableADD(UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid) As DataTable
        Get
            If Not IsNothing(keys(0)) Then
                Dim arrKey(0) As DataColumn
                ReDim arrKey(0)
                Dim Dept As New DataColumn
                Dept.ColumnName = "IDULTRAGRID_KEY"
                Dept.DataType = GetType(System.String)
                Dept.Caption = ""
                Dept.DefaultValue = "KEYULTRAGRID"
                arrKey(0) = Dept
                tblTypes.Columns.Add(Dept)
                With UltraGrid1.DisplayLayout.Bands(0).Columns
                    .Item(.Count - 1).Hidden = True
                End With

                Dim ind As Integer = 0
                Dim strkey As String = ""
                For Each row As DataRow In tblTypes.Rows
                    strkey = ""
                    ' The key is the key cells joined with "|" between them. For example, "A1"
                    ' and "23" give "A1|23", and "A" and "123" give "A|123".
                    For ind = 0 To UBound(skeys)
                        If ind > 0 Then strkey &= "|"
                        strkey &= row.Item(skeys(ind)).ToString
                    Next
                    row.Item("IDULTRAGRID_KEY") = strkey
                Next
                ' Setting the primary key throws if two rows have the same composite key.
                tblTypes.PrimaryKey = arrKey
            End If
            DocXml = New XmlDocument
            ' A missing ErroresGrid.xml throws here, after the key column has already been added.
            DocXml.Load(My.Application.Info.DirectoryPath & "\ErroresGrid.xml")
            Return tblTypes
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the active row's key in skeys order and in the same "|" format, then looks it up
    ''' with Find. It returns Nothing when there is no active row or no match.
    ''' </summary>
    Public Function seleccion(UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid) As DataRow
        Dim row As DataRow
        Dim ind As Integer = 0
        Dim strkey As String = ""

        If Not IsNothing(keys(0)) Then
            For ind = 0 To UBound(skeys)
                If Not IsNothing(UltraGrid1.ActiveRow) Then
                    If ind > 0 Then strkey &= "|"
                    strkey &= UltraGrid1.ActiveRow.Cells(skeys(ind)).Value
                Else
                    Return Nothing
                End If
            Next
            row = tblTypes.Rows.Find(strkey)
        Else
            If IsNothing(UltraGrid1.ActiveRow) Then
                Return Nothing
            End If
            row = DirectCast(UltraGrid1.ActiveRow.ListObject, DataRowView).Row
        End If
        Return row
    End Function

    Public Sub seleccionData(UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid, _oRowSelEspecifica As DataTable)
        Dim ind As Integer = 0
        Dim strkey As String = ""
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In UltraGrid1.Rows
            ' Without keys, ind is used as the table row index, so this depends on the grid rows
            ' being in the same order as the table rows.
            If (row.Cells(0).Value).ToString = "True" Then
                If Not IsNothing(keys(0)) Then
                    strkey = ""
                    strkey &= row.Cells.Item("IDULTRAGRID_KEY").Value
                    _oRowSelEspecifica.ImportRow(tblTypes.Rows.Find(strkey))
                Else
                    _oRowSelEspecifica.ImportRow(tblTypes.Rows(ind))
                End If
            End If
            ind += 1
        Next
    End Sub

    Public Sub UpdateCellGridKey(item As String, StrKey As String, valor As String)
        If Not IsNothing(keys(0)) Then
            Dim row As DataRow = tblTypes.Rows.Find(StrKey)
            row(item) = valor
        End If
    End Sub

    ''' <summary>
    ''' Finds the row that still has the placeholder key and gives it its real key. The primary key
    ''' allows only one such row.
    ''' </summary>
    Public Sub AddNewKey(valor As String)
        If Not IsNothing(keys(0)) Then
            Dim row As DataRow = tblTypes.Rows.Find("KEYULTRAGRID")
            row("IDULTRAGRID_KEY") = valor
        End If
    End Sub

    ''' <summary>
    ''' Compares the trimmed, upper-cased Text with each Sap node and returns the matching Flex
    ''' text. The last match wins, and an empty string means no match. It needs TypesTableADD to
    ''' have loaded DocXml first.
    ''' </summary>
    Function TError(Text As String, title As String) As String
        Dim sErr As String = ""
        Dim xmlNodeL As XmlNodeList = DocXml.SelectNodes("ErroresGrid/Error")
        For Each Node As XmlNode In xmlNodeL
            If UCase(Trim(Text)) = UCase(Trim(Node.SelectSingleNode("Sap").InnerText)) Then
                sErr = Node.SelectSingleNode("Flex").InnerText
            End If
        Next
        Return sErr
    End Function
End Class
