Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports welreLix

''' <summary>
''' The F8 lookup as a program calls it: CtrlF8.Mostrar reads the lookup from "P041.xml" beside the
''' library, replaces its parameters and shows frmAssistance (F8) or frmAssistanceSE (SE), or only
''' queries (BF8). The dialogs are worked from Application.Idle once they are on screen.
''' </summary>
<Collection("P041 WinForms")>
Public Class CtrlF8Tests
    Implements IDisposable

    ''' <summary>
    ''' {0} gives both NAME and SOURCE; {1} sets KEY, PARAM and VISIBLEPARAM together, so a column
    ''' is either a shown, filtering key or neither. LIKEPARAM is TRUE for every column.
    ''' </summary>
    Private Const COLUMNA As String = "<COLUMN><NAME>{0}</NAME><LENGHT>80</LENGHT><SOURCE>{0}</SOURCE><KEY>{1}</KEY>" &
        "<TIPO>STRING</TIPO><ALIGNMENT>LEFT</ALIGNMENT><VISIBLE>TRUE</VISIBLE><PARAM>{1}</PARAM><VISIBLEPARAM>{1}</VISIBLEPARAM>" &
        "<LIKEPARAM>TRUE</LIKEPARAM><MAYORNUMBERPARAM>FALSE</MAYORNUMBERPARAM><MENORNUMBERPARAM>FALSE</MENORNUMBERPARAM>" &
        "<IGUALNUMBERPARAM>FALSE</IGUALNUMBERPARAM></COLUMN>"
    Private Const CONSULTA As String = "<{0}><TITLE>Codigos</TITLE><SELECT>SELECT Codigo, Descripcion FROM gen_tabcod " &
        "WHERE Empresa = '@EMPRESA' ORDER BY {1}</SELECT><PAGINACION><PAGINA>2</PAGINA><CLAVE>Codigo</CLAVE></PAGINACION>{2}</{0}>"

    Private ReadOnly oCnn As New SqlConnection(TestDb.ConnectionString)

    Public Sub New()
        ' Beside the library, which the test runner may have copied elsewhere, go the lookup file and ErroresGrid.xml.
        Dim sDir As String = Path.GetDirectoryName(GetType(CtrlF8).Assembly.Location)
        ' BaseDirectory ends with a separator and GetDirectoryName does not, so the trim makes the
        ' same folder compare equal and skips copying a file onto itself.
        If sDir <> AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) Then
            IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErroresGrid.xml"), Path.Combine(sDir, "ErroresGrid.xml"), True)
        End If
        Dim sColumnas As String = String.Format(COLUMNA, "Codigo", "TRUE") & String.Format(COLUMNA, "Descripcion", "FALSE")
        ' Rewritten for each test: CODIGOS ordered by Codigo, GLOSAS by Descripcion, and CLAVES
        ' where both columns are keys.
        IO.File.WriteAllText(Path.Combine(sDir, "P041.xml"),
            "<P041>" & String.Format(CONSULTA, "CODIGOS", "Codigo", sColumnas) &
            String.Format(CONSULTA, "GLOSAS", "Descripcion", sColumnas) &
            String.Format(CONSULTA, "CLAVES", "Codigo", String.Format(COLUMNA, "Codigo", "TRUE") & String.Format(COLUMNA, "Descripcion", "TRUE")) & "</P041>")
        oCnn.Open()
        Call New SqlCommand("DELETE FROM gen_tabcod WHERE Empresa = 'T41F'", oCnn).ExecuteNonQuery()
        ' Ordered as text the codes run A1, B1, B10, C1, so pages of 2 are A1,B1 and B10,C1, and
        ' B10 falls inside a B1 to B9 range.
        For Each sFila As String In {"A1,Cero", "B1,Uno", "B10,Diez", "C1,Tres"}
            Dim oCmd As New SqlCommand("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T41F', 'LIX', @c, @d)", oCnn)
            oCmd.Parameters.AddWithValue("@c", sFila.Split(","c)(0))
            oCmd.Parameters.AddWithValue("@d", sFila.Split(","c)(1))
            oCmd.ExecuteNonQuery()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New SqlCommand("DELETE FROM gen_tabcod WHERE Empresa = 'T41F'", oCnn).ExecuteNonQuery()
        oCnn.Close()
    End Sub

    Private Function Ayuda(ByVal sTipo As String) As CtrlF8
        ' With MsgShowWindow False the tests read any error from MsgError, and each one asserts it
        ' empty.
        Dim oF8 As New CtrlF8 With {.sConexionGL = oCnn, .Tipo = sTipo, .MsgShowWindow = False}
        oF8.AddParametro("@Empresa", "T41F")
        Return oF8
    End Function

    ' Runs oAccion once on the first visible dialog of type T; the dialog is closed afterwards in any case.
    Private Shared Sub AlMostrar(Of T As Form)(ByVal oAccion As Action(Of T))
        ' Declared before the lambda so the lambda can remove itself from Application.Idle.
        Dim oHandler As EventHandler = Nothing
        oHandler = Sub(s, e)
                       ' Mostrar blocks the test thread in the dialog's message loop, where Idle
                       ' keeps firing; until a visible T exists the handler does nothing.
                       Dim oForm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                       If oForm Is Nothing Then Return
                       ' Removed before the action runs, so clicks that pump messages cannot start
                       ' it a second time.
                       RemoveHandler Application.Idle, oHandler
                       Try
                           oAccion(oForm)
                       Finally
                           ' Closing a dialog the action left open lets Mostrar return instead of
                           ' hanging the test.
                           If oForm.Visible Then oForm.Close()
                       End Try
                   End Sub
        ' Must be registered before Mostrar is called, since Mostrar does not return until the
        ' dialog closes.
        AddHandler Application.Idle, oHandler
    End Sub

    Private Shared Function Control(Of T As Control)(ByVal oForm As Form, ByVal sNombre As String) As T
        ' Searches nested controls and takes the first match; a wrong name throws on the empty
        ' array.
        Return CType(oForm.Controls.Find(sNombre, True)(0), T)
    End Function

    <Fact>
    Public Sub BF8_devuelve_sin_dialogo_la_fila_igual_al_valor_sin_LIKE()
        Dim oF8 As CtrlF8 = Ayuda("BF8")
        ' With LIKE on, 'B1' would also match B10; BF8 still returns exactly the B1 row.
        oF8.AddValores("Codigo", "B1")

        Dim oFila As DataRow = oF8.Mostrar("P041", "GLOSAS")

        Assert.Equal("", oF8.MsgError)
        Assert.Equal("Uno", oFila("Descripcion"))
    End Sub

    <Fact>
    Public Sub F8_pagina_con_Avanzar_y_devuelve_la_fila_activa()
        Dim aPaginas As New List(Of Integer)
        AlMostrar(Of solreNex.frmAssistance)(
            Sub(f)
                Dim oGrid As Infragistics.Win.UltraWinGrid.UltraGrid = Control(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "GRLista")
                aPaginas.Add(oGrid.Rows.Count)
                ' Avanzar loads the second page, B10 and C1, and its first row is the active one
                ' that Mostrar returns after cmdSalir.
                Control(Of Button)(f, "cmdAvanzar").PerformClick()
                aPaginas.Add(oGrid.Rows.Count)
                Control(Of Button)(f, "cmdSalir").PerformClick()
            End Sub)

        Dim oF8 As CtrlF8 = Ayuda("F8")
        Dim oFila As DataRow = oF8.Mostrar("P041", "CODIGOS")

        Assert.Equal("", oF8.MsgError)
        Assert.Equal({2, 2}, aPaginas)
        Assert.Equal("B10", oFila("Codigo"))
    End Sub

    <Fact>
    Public Sub F8_con_clave_de_dos_columnas_distingue_filas_cuyas_partes_unidas_coinciden()
        ' "B1" & "0Diez" and "B10" & "Diez" give the same text once joined.
        Call New SqlCommand("DELETE FROM gen_tabcod WHERE Empresa = 'T41F'", oCnn).ExecuteNonQuery()
        Call New SqlCommand("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T41F', 'LIX', 'B1', '0Diez')", oCnn).ExecuteNonQuery()
        Call New SqlCommand("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T41F', 'LIX', 'B10', 'Diez')", oCnn).ExecuteNonQuery()
        Dim iFilas As Integer
        AlMostrar(Of solreNex.frmAssistance)(
            Sub(f)
                iFilas = Control(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "GRLista").Rows.Count
                Control(Of Button)(f, "cmdSalir").PerformClick()
            End Sub)

        Dim oF8 As CtrlF8 = Ayuda("F8")
        Dim oFila As DataRow = oF8.Mostrar("P041", "CLAVES")

        Assert.Equal("", oF8.MsgError)
        ' Both rows show, and the returned one is the first in Codigo order, B1 with 0Diez.
        Assert.Equal(2, iFilas)
        Assert.Equal("0Diez", oFila("Descripcion"))
    End Sub

    <Fact>
    Public Sub SE_devuelve_las_filas_marcadas_y_llevadas_a_la_segunda_grilla_dentro_del_rango()
        Dim bCodigoVisible As Boolean
        AlMostrar(Of solreNex.frmAssistanceSE)(
            Sub(f)
                Dim oGrid As Infragistics.Win.UltraWinGrid.UltraGrid = Control(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "GRLista")
                bCodigoVisible = Not oGrid.DisplayLayout.Bands(0).Columns("Codigo").Hidden
                For Each oRow As Infragistics.Win.UltraWinGrid.UltraGridRow In oGrid.Rows
                    ' Cell 0 is the check column that the SE result puts first.
                    oRow.Cells(0).Value = True
                Next
                ' BtnSeleccionar moves the checked rows to the second grid, which is what
                ' oRowSelEspecifica holds after cmdSalir.
                Control(Of Button)(f, "BtnSeleccionar").PerformClick()
                Control(Of Button)(f, "cmdSalir").PerformClick()
            End Sub)
        Dim oF8 As CtrlF8 = Ayuda("SE")
        ' As text B10 sorts before B9, so the range B1 to B9 keeps B1 and B10 and drops A1 and C1.
        oF8.AddValores("Codigo", "B1", "B9")

        oF8.Mostrar("P041", "CODIGOS")

        Assert.Equal("", oF8.MsgError)
        Assert.True(bCodigoVisible)
        Assert.Equal({"B1", "B10"}, oF8.oRowSelEspecifica.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Codigo"))).ToArray())
    End Sub
End Class

' The tests that build WinForms dialogs and controls run alone, after the others.
<CollectionDefinition("P041 WinForms", DisableParallelization:=True)>
Public Class P041WinForms
End Class
