' Stand-in for Evtazo.FlexQuery, the lookup dialog of the COM library Evtazo (no COM here). It runs
' a query over SqlClient on the connection that Conexion hands it, shows the rows as a pick list and
' returns the picked row's columns joined by "#" (ValorColumna(n) holds each one).
' The query is SelectSQL with the columns set by Columna(n)/Param(n) ("Caption#width#field#LIKE";
' width 0 hides the column, LIKE lets the search box match it), or the one that ArchivoQuery names
' as "IdConsulta@<folder>\<file>.qry#p1#p2...". A query file is plain text, one section a query:
'   [IdConsulta]
'   Titulo=<title of the dialog>
'   SQL=<text of the query; several SQL= lines are joined with a space>
'   Columna=<Caption#width#field#LIKE>   (one line a column, in order)
' In SQL=, $n$ (unquoted) stands where a value goes: the query runs with the SqlParameter @pn holding
' pn (a pn that the caller wrapped in single quotes is taken without them, with '' read as ').
' {n} stands where the caller hands a column name or a piece of SQL: pn goes into the text as it is.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ProgId("Evtazo.FlexQuery")>
Public Class FlexQuery

    Private connect As String = ""
    Private ReadOnly columnas As New SortedDictionary(Of Short, String)
    Private ReadOnly valores As New Dictionary(Of Short, String)
    Private ReadOnly parametros As New List(Of SqlParameter)

    Public Property Titulo As String = ""
    Public Property SelectSQL As String = ""
    Public Property ArchivoQuery As String = ""

    ''' <summary>
    ''' The signed-in connection: its Connect string ("SERVER=..;UID=..;PWD=..;DATABASE=..") is where
    ''' the query runs.
    ''' </summary>
    Public WriteOnly Property Conexion As RDO.rdoConnection
        Set(ByVal value As RDO.rdoConnection)
            connect = value.Connect
        End Set
    End Property

    Public Property Columna(ByVal Index As Short) As String
        Get
            Return If(columnas.ContainsKey(Index), columnas(Index), "")
        End Get
        Set(ByVal value As String)
            columnas(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Another name for Columna.
    ''' </summary>
    Public Property Param(ByVal Index As Short) As String
        Get
            Return Columna(Index)
        End Get
        Set(ByVal value As String)
            Columna(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' The picked row's value of column Index, "" when nothing was picked.
    ''' </summary>
    Public ReadOnly Property ValorColumna(ByVal Index As Short) As String
        Get
            Return If(valores.ContainsKey(Index), valores(Index), "")
        End Get
    End Property

    ''' <summary>
    ''' Shows the pick list and returns the picked values joined by "#", or "" when it is closed
    ''' without a pick.
    ''' </summary>
    Public Function Muestra() As String
        parametros.Clear()
        If ArchivoQuery <> "" Then LeerArchivoQuery()
        Dim tabla As New DataTable
        Using cn As New SqlConnection(ConexionNet(connect)), da As New SqlDataAdapter(SelectSQL, cn)
            da.SelectCommand.Parameters.AddRange(parametros.ToArray())
            da.Fill(tabla)
        End Using
        Return Elegir(tabla)
    End Function

    ''' <summary>
    ''' Loads Titulo, SelectSQL, its parameters and the columns from the query that ArchivoQuery names.
    ''' </summary>
    Private Sub LeerArchivoQuery()
        Dim partes() As String = Split(Mid(ArchivoQuery, InStr(ArchivoQuery, "@") + 1), "#")
        Dim id As String = Left(ArchivoQuery, InStr(ArchivoQuery, "@") - 1)
        Dim enSeccion As Boolean = False
        Dim sql As New List(Of String)
        columnas.Clear()
        For Each linea As String In File.ReadAllLines(RutaLocal(partes(0)))
            linea = linea.Trim()
            If linea.StartsWith("[") Then
                If enSeccion Then Exit For
                enSeccion = String.Equals(linea, "[" & id & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf enSeccion AndAlso InStr(linea, "=") > 0 Then
                Dim valor As String = Mid(linea, InStr(linea, "=") + 1)
                Select Case UCase(Left(linea, InStr(linea, "=") - 1))
                    Case "TITULO" : Titulo = valor
                    Case "SQL" : sql.Add(valor)
                    Case "COLUMNA" : columnas(CShort(columnas.Count + 1)) = valor
                End Select
            End If
        Next
        If sql.Count = 0 Then Throw New ArgumentException("La consulta " & id & " no está en " & partes(0))
        SelectSQL = String.Join(" ", sql)
        For i As Integer = 1 To partes.Length - 1
            If InStr(SelectSQL, "$" & i & "$") > 0 Then
                Dim valor As String = partes(i)
                If Len(valor) >= 2 AndAlso valor.StartsWith("'") AndAlso valor.EndsWith("'") Then valor = Mid(valor, 2, Len(valor) - 2).Replace("''", "'")
                SelectSQL = Replace(SelectSQL, "$" & i & "$", "@p" & i)
                parametros.Add(New SqlParameter("@p" & i, valor))
            End If
            SelectSQL = Replace(SelectSQL, "{" & i & "}", partes(i))
        Next
    End Sub

    ''' <summary>
    ''' A path written with "\" names the same file on this machine; a file name differing only in
    ''' case from the one on disk is taken as that file.
    ''' </summary>
    Private Shared Function RutaLocal(ByVal ruta As String) As String
        ruta = ruta.Replace("\"c, Path.DirectorySeparatorChar)
        Dim dir As String = Path.GetDirectoryName(ruta)
        If File.Exists(ruta) OrElse Not Directory.Exists(dir) Then Return ruta
        For Each f As String In Directory.GetFiles(dir)
            If String.Equals(Path.GetFileName(f), Path.GetFileName(ruta), StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return ruta
    End Function

    ''' <summary>
    ''' The SqlClient form of an RDO/ODBC connect string: its SERVER, UID, PWD and DATABASE.
    ''' </summary>
    Private Shared Function ConexionNet(ByVal odbc As String) As String
        Dim b As New SqlConnectionStringBuilder
        For Each par As String In Split(odbc, ";")
            Dim i As Integer = InStr(par, "=")
            If i = 0 Then Continue For
            Select Case UCase(Trim(Left(par, i - 1)))
                Case "SERVER" : b.DataSource = Mid(par, i + 1)
                Case "UID" : b.UserID = Mid(par, i + 1)
                Case "PWD" : b.Password = Mid(par, i + 1)
                Case "DATABASE" : b.InitialCatalog = Mid(par, i + 1)
            End Select
        Next
        Return b.ConnectionString
    End Function

    ''' <summary>
    ''' Shows the rows in a modal pick list; Enter or a double click picks the current row, Esc
    ''' closes without a pick. Without columns set, every column of the query is shown.
    ''' </summary>
    Private Function Elegir(ByVal tabla As DataTable) As String
        valores.Clear()
        If columnas.Count = 0 Then
            For Each c As DataColumn In tabla.Columns
                columnas(CShort(c.Ordinal + 1)) = c.ColumnName & "#15#" & c.ColumnName & "#LIKE"
            Next
        End If
        Dim vista As New DataView(tabla)
        Using f As New Form With {.Text = Titulo, .Size = New Size(640, 420), .StartPosition = FormStartPosition.CenterParent,
                                  .KeyPreview = True, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim buscar As New TextBox With {.Dock = DockStyle.Top}
            Dim grilla As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AutoGenerateColumns = False,
                .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .MultiSelect = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False}
            Dim busqueda As New List(Of String)
            For Each spec As String In columnas.Values
                Dim p() As String = (spec & "###").Split("#"c)
                Dim ancho As Integer = CInt(Val(p(1)))
                grilla.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = p(0), .DataPropertyName = p(2),
                                   .Width = Math.Max(ancho * 8, 10), .Visible = ancho > 0})
                If UCase(Trim(p(3))) = "LIKE" Then busqueda.Add(p(2))
            Next
            grilla.DataSource = vista
            f.Controls.Add(grilla)
            f.Controls.Add(buscar)
            AddHandler buscar.TextChanged,
                Sub()
                    Dim t As String = System.Text.RegularExpressions.Regex.Replace(buscar.Text.Replace("'", "''"), "[\[\]%*]", "[$0]")
                    vista.RowFilter = If(t = "", "", String.Join(" OR ", busqueda.Select(Function(c) "CONVERT([" & c & "], 'System.String') LIKE '%" & t & "%'")))
                End Sub
            Dim elegido As DataRowView = Nothing
            Dim tomar As Action = Sub()
                                      If grilla.CurrentRow IsNot Nothing Then elegido = CType(grilla.CurrentRow.DataBoundItem, DataRowView)
                                      f.Close()
                                  End Sub
            AddHandler grilla.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then tomar()
            AddHandler f.KeyDown,
                Sub(s, e)
                    If e.KeyCode = Keys.Enter Then
                        e.Handled = True
                        tomar()
                    ElseIf e.KeyCode = Keys.Escape Then
                        f.Close()
                    End If
                End Sub
            f.ShowDialog()
            If elegido Is Nothing Then Return ""
            Dim partes As New List(Of String)
            For Each par As KeyValuePair(Of Short, String) In columnas
                Dim campo As String = (par.Value & "###").Split("#"c)(2)
                valores(par.Key) = If(tabla.Columns.Contains(campo), Trim(elegido(campo).ToString()), "")
                partes.Add(valores(par.Key))
            Next
            Return String.Join("#", partes)
        End Using
    End Function

End Class
