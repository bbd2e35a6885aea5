''' <summary>
''' Shows the outcome of a document-generation run in a grid and lets the user open any listed
''' document in another program. The caller assigns DTResul, and optionally RutaComunes, before the
''' form loads. Load locks the table's columns and lays out the grid. Clicking a number cell builds
''' a key=value string for that row and launches Panel_ComunicadorDDE.exe with it, found either
''' under RutaComunes or beside the running assembly.
''' </summary>
Public Class FrmResultado
#Region " Declaraciones "
    ''' <summary>
    ''' Must be set before the form loads, and must contain every column named in Load, or the
    ''' column lookups there fail.
    ''' </summary>
    Public DTResul As DataTable
    ''' <summary>
    ''' Optional base folder for the launcher; a trailing slash is trimmed on first use and the
    ''' field keeps that trimmed value.
    ''' </summary>
    Public RutaComunes As String
#End Region

#Region " Inicializacion de Formularios "
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Close ends ShowDialog without disposing the form; Hide leaves the owner disabled under Mono.
        Close()
    End Sub

    Private Sub FrmResultado_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Marking the columns read-only keeps the grid from editing the data the caller passed in.
        DTResul.Columns("TipoDocto").ReadOnly = True
        DTResul.Columns("Correlativo").ReadOnly = True
        DTResul.Columns("Numero").ReadOnly = True
        DTResul.Columns("Idctacte").ReadOnly = True
        DTResul.Columns("Agrupar").ReadOnly = True
        DTResul.Columns("DoctoCreado").ReadOnly = True
        DTResul.Columns("TipoDoctoDestino").ReadOnly = True
        DTResul.Columns("NumeroDestino").ReadOnly = True
        DTResul.Columns("FechaDestino").ReadOnly = True
        DTResul.Columns("CorrelativoDestino").ReadOnly = True

        GridResul.DataSource = DTResul
        With GridResul.DisplayLayout.Bands(0).Columns
            .Item("TipoDocto").Width = 150
            .Item("TipoDocto").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("TipoDocto").Header.Caption = "Documento Origen"
            .Item("Correlativo").Width = 0
            .Item("Correlativo").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Correlativo").Hidden = True
            ' The Button style is what makes GridResul_ClickCellButton fire for this column; the
            ' blue underline only makes it look like a link.
            .Item("Numero").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button
            .Item("Numero").Width = 80
            .Item("Numero").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("Numero").CellAppearance.ForeColor = Color.Blue
            .Item("Numero").CellAppearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.True
            .Item("Numero").Header.Caption = "Número"
            .Item("Idctacte").Width = 0
            .Item("Idctacte").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Idctacte").Hidden = True
            .Item("Agrupar").Width = 0
            .Item("Agrupar").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Agrupar").Hidden = True
            .Item("DoctoCreado").Width = 320
            .Item("DoctoCreado").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("DoctoCreado").Header.Caption = "Resultado Operación"
            .Item("TipoDoctoDestino").Width = 150
            .Item("TipoDoctoDestino").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("TipoDoctoDestino").Header.Caption = "Documento Destino"
            .Item("NumeroDestino").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button
            .Item("NumeroDestino").Width = 80
            .Item("NumeroDestino").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("NumeroDestino").Header.Caption = "Número"
            .Item("NumeroDestino").CellAppearance.ForeColor = Color.Blue
            .Item("NumeroDestino").CellAppearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.True
            .Item("FechaDestino").Width = 0
            .Item("FechaDestino").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("FechaDestino").Hidden = True
            .Item("CorrelativoDestino").Width = 0
            .Item("CorrelativoDestino").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("CorrelativoDestino").Hidden = True
        End With
    End Sub

    Private Sub GridResul_ClickCellButton(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles GridResul.ClickCellButton
        Dim aApp As String = ""

        ' Relies on the table's column order: index 2 is Numero and index 7 is NumeroDestino,
        ' while 0, 1 and 3 give the origin type, correlativo and account and 6 and 9 the
        ' destination ones.
        If e.Cell.Column.Index = 2 Or e.Cell.Column.Index = 7 Then
            If e.Cell.Column.Index = 2 Then ' Numero
                ' A row with no number has no document to open, so nothing is launched.
                If GridResul.Rows(e.Cell.Row.Index).Cells(2).Text = "" Then
                    Exit Sub
                End If
                ' Builds a semicolon-separated key=value list for the origin document, for example
                ' "Aplicacion=INGDOCTO.EXE;Empresa=E;TipoDocto=T;Correlativo=C;CtaCte=A;Numero=N;AppAnterior=Panel_Comunicador.exe;".
                aApp = "Aplicacion=INGDOCTO.EXE;Empresa=" & ParamSeguridadERP.ApEmpresa & ";TipoDocto=" & GridResul.Rows(e.Cell.Row.Index).Cells(0).Text & _
                       ";Correlativo=" & GridResul.Rows(e.Cell.Row.Index).Cells(1).Text & ";CtaCte=" & GridResul.Rows(e.Cell.Row.Index).Cells(3).Text & _
                       ";Numero=" & GridResul.Rows(e.Cell.Row.Index).Cells(2).Text & ";AppAnterior=Panel_Comunicador.exe;"
            Else
                If GridResul.Rows(e.Cell.Row.Index).Cells(7).Text = "" Then
                    Exit Sub
                End If
                ' Same list for the destination document, except that CtaCte is still taken from
                ' the origin account column, index 3.
                aApp = "Aplicacion=INGDOCTO.EXE;Empresa=" & ParamSeguridadERP.ApEmpresa & ";TipoDocto=" & GridResul.Rows(e.Cell.Row.Index).Cells(6).Text & _
                       ";Correlativo=" & GridResul.Rows(e.Cell.Row.Index).Cells(9).Text & ";CtaCte=" & GridResul.Rows(e.Cell.Row.Index).Cells(3).Text & _
                       ";Numero=" & GridResul.Rows(e.Cell.Row.Index).Cells(7).Text & ";AppAnterior=Panel_Comunicador.exe;"
            End If

            ' Ejecuta Ingreso de Documento
            Dim ArchivoExe As String = Microsoft.VisualBasic.Left(Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase, Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase.Length - 21)

            ' CodeBase is a file URI, so it is turned into a local path before folder segments are
            ' appended.
            ArchivoExe = New Uri(ArchivoExe).LocalPath
            ' Processes started afterwards inherit this variable, so the launcher gets the list
            ' both from its environment and as its argument.
            Environment.SetEnvironmentVariable("INGDOCTODDE", aApp)
            If Not IsNothing(RutaComunes) Then
                If Trim(RutaComunes) <> "" Then
                    RutaComunes = Trim(RutaComunes)
                    ' Removes one trailing separator, so "C:\App\" becomes "C:\App" and the result
                    ' is "C:\App\..\Comunes\Panel_ComunicadorDDE.exe".
                    If RutaComunes(RutaComunes.Length - 1) = "\" Or RutaComunes(RutaComunes.Length - 1) = "/" Then
                        RutaComunes = Microsoft.VisualBasic.Left(RutaComunes, RutaComunes.Length - 1)
                    End If
                    ArchivoExe = RutaComunes & "\..\Comunes\Panel_ComunicadorDDE.exe"
                Else
                    ' A RutaComunes made only of blanks is treated as unset, so the path beside
                    ' the running assembly is used.
                    ArchivoExe = ArchivoExe & "\..\Comunes\Panel_ComunicadorDDE.exe"
                End If
            Else
                ArchivoExe = ArchivoExe & "\..\Comunes\Panel_ComunicadorDDE.exe"
            End If
            ' The list is also passed as the command-line argument.
            Process.Start(ArchivoExe, aApp)
        End If
    End Sub

    Private Sub GridResul_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GridResul.InitializeLayout

    End Sub

    Private Sub GridResul_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridResul.KeyDown
        ' Swallowing Delete keeps the key from reaching the grid, so it has no effect on the
        ' result rows.
        If e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = True
        End If
    End Sub
#End Region

End Class
