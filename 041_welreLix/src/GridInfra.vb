Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
''' <summary>
''' Builds an in-memory table column by column, binds it to an UltraGrid, and can give it a key made
''' from chosen columns.
''' </summary>
Public Class GridInfra

    Private tblTypes As Data.DataTable = Nothing  ' tabla virtual para Ultragrid 

    Dim Arre() As String    ' array de carga para tblTypes
    Dim keys(0) As Data.DataColumn  ' columnas claves para Ultragrid 
    Dim skeys(0)  As Int32
    Dim DocXml As System.Xml.XmlDocument
    '----------------------------------------------
    ' @Variables tipo Objeto para las columnas del Grid
    '----------------------------------------------
    '    propiedad controles del Grid
    '--------------------------------------
    ' @Objetos disponibles
    '     - Dtp: datepicker,Name : TypeDtp
    '     - UltraCombo:   Name: TypeCombo
    '     - UltraTextEditor: Name: TypeTxt
    '     - UltraCurrencyEditor: Name: TypeNum
    '     - UltraPercentEditor  Name: TypePOr
    '--------------------------------------
    ' --------------------------------------
    '        Propiedades del control con espacio en el Grid
    '---------------------------------------
    ' @idcolumna   :      Int32      --> numero de la columna
    ' @title       :      titulo de Cabecera al refernciar la clase
    ' @titleBD     :      titulo con el cual hara match de la columna
    ' @Width       :      Int16     --> dimension de la columna
    ' @Readonly    :      boolean   --> columnas del Grid 
    ' @Type obj    :      TypeDtp,TypeCombo, TypeTxt, TypeNum, TypePor
    '---------------------------------------
    '------------------------------------------------------------------------
    ' Prop,estadisiticas y metodos para concatenar la llave
    ' KeysTable     :     Array de Id esde las columnas seleccionadas 
    ' IdtblTypes ( caso MultiColumn)
    '------------------------------------------------------------------------

    ' ----------------------------------------------
    '        P R O P I E D A D E S  
    ' ----------------------------------------------

    ' ---------------------------------------------
    '   Propiedades del Grid 
    ' ---------------------------------------------
    Public Sub PropiedadesGrid(ByVal UltraGrid1 As UltraGrid, ByVal IdColumn As Int32,
                               ByVal title As String, ByVal titleBD As String, ByVal Type As Control,
                               ByVal TypeDato As System.Type, ByVal width As Int32, ByVal Key As Boolean,
                               Optional ByVal Align As String = "", Optional bReadonly As Boolean = True)

        UltraGrid1.DisplayLayout.Bands(0).Override.CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        TypesTablePropiedades(titleBD, TypeDato)
        ' IdColumn must equal the position of the column just added, so columns are declared in
        ' ascending order from 0.
        tblTypes.Columns(IdColumn).Caption = title

        If Key Then
            ' keys and skeys grow together. The first key fills slot 0 and each later one adds a
            ' slot, so key columns 0 and 2 give skeys = {0, 2}.
            If IsNothing(keys(0)) = False Then
                ReDim Preserve keys(UBound(skeys) + 1)
                ReDim Preserve skeys(UBound(skeys) + 1)
            End If
            keys(UBound(skeys)) = tblTypes.Columns(IdColumn)
            skeys(UBound(skeys)) = IdColumn
        End If

        ' Rebinding after each column makes band column IdColumn exist before it is set up below.
        UltraGrid1.DataSource = tblTypes
        Dim colscolletion As Infragistics.Win.UltraWinGrid.ColumnsCollection
        colscolletion = UltraGrid1.DisplayLayout.Bands(0).Columns
        colscolletion.Item(IdColumn).Width = width
        colscolletion.Item(IdColumn).EditorControl = Type
        ' habilitar o deshabilitar columnas.
        If width = 0 Then
            colscolletion.Item(IdColumn).Hidden = True
        End If

        ' Any other alignment text leaves the alignment unchanged.
        Select Case UCase(Align)
            Case "CENTER"
                colscolletion.Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Case "LEFT"
                colscolletion.Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Case "RIGHT"
                colscolletion.Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            Case ""
                colscolletion.Item(IdColumn).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Default
        End Select

        If bReadonly Then
            colscolletion.Item(IdColumn).CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Else
            colscolletion.Item(IdColumn).CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit
        End If
    End Sub

    ' ---------------------------------------------
    '   Propiedades del tblTypes 
    ' ---------------------------------------------
    Public Sub TypesTablePropiedades(ByVal Title As String, ByVal Type As Type)

        If IsNothing(tblTypes) Then
            tblTypes = New Data.DataTable("tblTypes")
        End If
        tblTypes.Columns.Add(Title, Type)

    End Sub

    '------------------------------------------------
    ' @ Metodos y Propiedades del Data
    ' @ Estructura de carga del tblTable
    '------------------------------------------------
    Public Sub GridNew()
        Arre = Nothing
    End Sub

    ''' <summary>
    ''' Key settings in keys and skeys are cleared too. The next column declared creates a new table.
    ''' </summary>
    Public Sub GridClear()
        Arre = Nothing
        tblTypes = Nothing
        ReDim keys(0)
        ReDim skeys(0)
    End Sub

    ''' <summary>
    ''' Adds the values collected by GridADD as one row. Call GridNew before collecting the next
    ''' row.
    ''' </summary>
    Public Sub GridAddRow()
        tblTypes.Rows.Add(Arre)
    End Sub

    Public Sub GridADD(ByVal dato As String)

        If IsNothing(Arre) Then
            ReDim Preserve Arre(0)
        Else
            ' Grows the array by one, so values line up with the table columns in call order.
            ReDim Preserve Arre(Arre.Length)
        End If
        Arre(Arre.Length - 1) = dato
    End Sub

    ' --------------------------------------------------
    ' @Carga de datatable con  Ultragrid 
    ' --------------------------------------------------

    Public Sub GridAddDatatable(ByVal dt As Data.DataTable, ByVal tipo As String)
        Dim row As Data.DataRow
        ' Only tipo "SE" sets this default, and it is set before the rows are imported. ImportRow
        ' matches columns by name.
        If tipo = "SE" Then
            tblTypes.Columns(0).DefaultValue = "FALSE"
        End If
        For Each row In dt.Rows
            tblTypes.ImportRow(row)
        Next
    End Sub

    ' -------------------------------------------
    '   creando llave virtual en la tabla del Grid
    ' ------------------------------------------
    Public ReadOnly Property TypesTableADD(ByVal UltraGrid1 As UltraGrid) As Data.DataTable
        Get
            ' Each read adds the key column again, so reading this twice on one table throws a
            ' duplicate column name error.
            If (IsNothing(keys(0)) = False) Then  'si existe algun campo llave
                Dim ColumnsCol As Infragistics.Win.UltraWinGrid.ColumnsCollection
                Dim col As Data.DataColumn
                Dim dColumns(0) As Data.DataColumn
                ReDim dColumns(0)
                Dim Valor As String
                Dim i, y As Integer
                Dim row As Data.DataRow
                col = New Data.DataColumn()
                col.ColumnName = "IDULTRAGRID_KEY"
                col.DataType = GetType(System.String)
                col.Caption = ""
                ' Rows added later carry this default until AddNewKey gives them a real key.
                col.DefaultValue = "KEYULTRAGRID"
                dColumns(0) = col
                tblTypes.Columns.Add(col)

                ' Hide key  column
                ColumnsCol = UltraGrid1.DisplayLayout.Bands(0).Columns
                ' The key column is the last one in the band because it was added last.
                ColumnsCol.Item(ColumnsCol.Count - 1).Hidden = True
                i = 0
                Valor = ""

                For Each row In tblTypes.Rows
                    Valor = ""
                    For y = 0 To UBound(skeys)
                        ' Key values are joined with "|" between them, for example "AB" and "7"
                        ' give "AB|7" and "A" and "B7" give "A|B7".
                        If y > 0 Then Valor += "|"
                        Valor += row.Item(skeys(y)).ToString
                    Next
                    row.Item("IDULTRAGRID_KEY") = Valor
                Next

                ' Assigning the primary key throws if two rows end up with the same joined key.
                tblTypes.PrimaryKey = dColumns

            End If
            DocXml = New System.Xml.XmlDocument

            ' TError reads this document, so this property must be read before TError is called. A
            ' missing file throws here.
            DocXml.Load(My.Application.Info.DirectoryPath & "\ErroresGrid.xml")
            Return tblTypes
        End Get
    End Property

    ' -------------------------------------------------
    '   Selecionar una FIla de la tabla 
    ' -------------------------------------------------
    Public Function seleccion(UltraGrid1 As UltraGrid) As Data.DataRow
        Dim Valor As String = ""
        Dim i As Integer = 0
        Dim _oRow As Data.DataRow


        ' Rebuilds the joined key from the active row's cells in the same order used to build it.
        ' With no active row, Nothing is returned.
        If Not IsNothing(keys(0)) Then
            For i = 0 To UBound(skeys)
                If Not IsNothing(UltraGrid1.ActiveRow) Then
                    If i > 0 Then Valor = Valor & "|"
                    Valor = Valor & UltraGrid1.ActiveRow.Cells(skeys(i)).Value
                Else
                    Return Nothing
                End If
            Next

            _oRow = tblTypes.Rows.Find(Valor)
        Else
            ' Without key columns the data row bound to the active row is returned, and
            ' ActiveRow must be set.
            _oRow = CType(UltraGrid1.ActiveRow.ListObject, Data.DataRowView).Row
        End If


        Return _oRow


    End Function

    ' --------------------------------------------------------
    '   selecionar multiples filas  de tabla del Grid para formulario 
    ' --------------------------------------------------------
    Public Sub seleccionData(UltraGrid1 As UltraGrid, _oRowSelEspecifica As Data.DataTable)
        Dim Valor As String = ""
        Dim cont As Integer = 0

        ' Copies one table row per grid row by position, starting at 0. All rows are copied, not
        ' only the selected ones.
        For Each Dat As UltraGridRow In UltraGrid1.Rows
            _oRowSelEspecifica.ImportRow(tblTypes.Rows(cont))
            cont += 1
        Next

    End Sub

    Public Sub UpdateCellGridKey(item As String, StrKey As String, valor As String)
        If Not IsNothing(keys(0)) Then
            ' StrKey is the joined key, "|" between its values. If no row matches, Find returns
            ' Nothing and the assignment throws.
            Dim FilaId = tblTypes.Rows.Find(StrKey)
            FilaId(item) = valor
        End If
    End Sub

    Public Sub AddNewKey(valor As String)
        If Not IsNothing(keys(0)) Then
            ' The primary key lets only one row at a time hold the default key text.
            Dim _oRow As Data.DataRow = tblTypes.Rows.Find("KEYULTRAGRID")
            _oRow.Item("IDULTRAGRID_KEY") = valor
        End If
    End Sub

    Public Function TError(Text As String, title As String) As String
        Dim rm As String = ""
        Dim colListNoteTitleNodes As Xml.XmlNodeList
        colListNoteTitleNodes = DocXml.SelectNodes("ErroresGrid/Error")

        For Each itemNodo As Xml.XmlNode In colListNoteTitleNodes
            ' Matching trims and ignores case. A later match overwrites an earlier one, and no
            ' match returns "".
            If UCase(Trim(Text)) = UCase(Trim(itemNodo.SelectSingleNode("Sap").InnerText)) Then
                rm = itemNodo.SelectSingleNode("Flex").InnerText
            End If
        Next
        Return rm
    End Function
End Class
