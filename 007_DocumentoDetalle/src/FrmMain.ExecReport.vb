' Collects report filter values from the form into DBTable and then previews or prints the Crystal
' Reports report built from them. Text boxes, combo boxes and check boxes push their values into
' DBTable through Control2Table, mostly from LostFocus or change events. Pressing F8 in a box, or
' clicking its F8 button, opens a lookup whose chosen code is written into the box and pushed the
' same way. Each lookup first reads a per-company setting from Gen_Tabcod over the shared
' connection oConexion and passes it to Call_ConsF8. Preview and print both take the report name
' from DD_Format, check the period filter, and need CR_ProcessReport to return 0 before they use
' DBTable.Report.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


#Region " F8 "

    '----------------------------------------------------------------------------------------------------------
    '   Consultas F8 
    '   Consultas a Diferentes Tablas de PelneMex con la Opcion de Seleccion 
    '----------------------------------------------------------------------------------------------------------
    Private Sub F8CompraIni_Click(sender As Object, e As EventArgs) Handles F8CompraIni.Click
        ' Lookup for the lower buyer bound: reads the company's COMPRADOR setting, opens the
        ' Call_ConsF8 lookup with it, and copies the chosen code into TxtCompraIni.
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        ' The Empresa, Tipo and Codigo values pick the setting row, and only the first row the
        ' reader returns is used.
        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'COMPRADOR' "
        ' A Nothing company is sent to the parameter as an empty string, but the filter built
        ' below concatenates MyAudit.empresa as it is.
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        ' A CommandTimeout of 0 lets the query run with no time limit.
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        ' When no setting row exists, no lookup opens and the text box is left as it was.
        If Rs_Tbl.Read Then
            ' The filter joins the quoted company and the trimmed setting with '#'; for example,
            ' company 01 and Texto " ABC " give '01'#'ABC'.
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            ' Call_ConsF8 fills Retornos, and the code below treats a non-empty Retornos(1) as the
            ' user's selection.
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtCompraIni.Text = Retornos(1)
                ' Setting Text from code does not raise LostFocus, so the handler is called
                ' directly to process the new value as if the user had left the box.
                TxtCompraIni_LostFocus(sender, e)
            End If
        End If
        ' The reader is closed so the shared oConexion can run the next command, because a
        ' SqlConnection allows only one open reader unless multiple active result sets are
        ' enabled.
        Rs_Tbl.Close()
    End Sub
    ''' <summary>
    ''' Same steps as F8CompraIni_Click, using the same COMPRADOR setting, but the selection goes to
    ''' TxtCompraFin, so both range ends offer the same list.
    ''' </summary>
    Private Sub F8CompraFin_Click(sender As Object, e As EventArgs) Handles F8CompraFin.Click
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'COMPRADOR' "
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        If Rs_Tbl.Read Then
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtCompraFin.Text = Retornos(1)
                TxtCompraFin_LostFocus(sender, e)
            End If
        End If
        Rs_Tbl.Close()
    End Sub
    ''' <summary>
    ''' Lookup for the lower local bound: same steps as the buyer lookup, but it reads the LOCAL
    ''' setting and fills TxtLocalIni.
    ''' </summary>
    Private Sub F8LocalIni_Click(sender As Object, e As EventArgs) Handles F8LocalIni.Click
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'LOCAL' "
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        If Rs_Tbl.Read Then
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtLocalIni.Text = Retornos(1)
                TxtLocalIni_LostFocus(sender, e)
            End If
        End If
        Rs_Tbl.Close()

    End Sub
    ''' <summary>
    ''' Same LOCAL lookup as F8LocalIni_Click, writing the selection into TxtLocalFin and running
    ''' its LostFocus handler.
    ''' </summary>
    Private Sub F8LocalFin_Click(sender As Object, e As EventArgs) Handles F8LocalFin.Click
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'LOCAL' "
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        If Rs_Tbl.Read Then
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtLocalFin.Text = Retornos(1)
                TxtLocalFin_LostFocus(sender, e)
            End If
        End If
        Rs_Tbl.Close()
    End Sub
    ''' <summary>
    ''' Lookup for the lower zone bound: same steps, driven by the ZONA setting, filling TxtZonaIni.
    ''' </summary>
    Private Sub F8ZonaIni_Click(sender As Object, e As EventArgs) Handles F8ZonaIni.Click
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'ZONA' "
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        If Rs_Tbl.Read Then
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtZonaIni.Text = Retornos(1)
                TxtZonaIni_LostFocus(sender, e)
            End If
        End If
        Rs_Tbl.Close()

    End Sub
    ''' <summary>
    ''' Same ZONA lookup as F8ZonaIni_Click, writing the selection into TxtZonaFin.
    ''' </summary>
    Private Sub F8ZonaFin_Click(sender As Object, e As EventArgs) Handles F8ZonaFin.Click
        Dim Filtro_F8 As String
        Dim Xsql As String
        Dim Resp As Boolean
        Dim Retornos(10) As String
        Dim Cmd_tbl As New SqlClient.SqlCommand
        Dim Rs_Tbl As SqlClient.SqlDataReader

        Xsql = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And " _
        & " Codigo = 'ZONA' "
        Cmd_tbl.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Cmd_tbl.CommandText = Xsql
        Cmd_tbl.Connection = oConexion
        Cmd_tbl.CommandTimeout = 0
        Rs_Tbl = Cmd_tbl.ExecuteReader
        If Rs_Tbl.Read Then
            Filtro_F8 = "'" & MyAudit.empresa & "'#'" & Trim(CType(Rs_Tbl("Texto"), String)) & "'"
            Resp = Call_ConsF8("InGGen", "Comercial.qry", Filtro_F8, Retornos)
            If Retornos(1) <> "" Then
                TxtZonaFin.Text = Retornos(1)
                TxtZonaFin_LostFocus(sender, e)
            End If
        End If
        Rs_Tbl.Close()

    End Sub
#End Region
#Region " Static Methods"

    '----------------------------------------------------------------------------------------------------------
    '  Control2Table
    '  Set DBTable Values using Control Texts
    '----------------------------------------------------------------------------------------------------------
    Private Sub Control2Table(ByVal Column As DBTable.fhc_Columns, ByRef Ctrl As Control)
        ' Copies a control's value into the DBTable column, then reads the column back so the
        ' control shows what DBTable actually stored.
        Dim AuxCombo As ComboBox
        Dim AuxCheck As CheckBox
        Dim AuxText As TextBox
        Dim Value As String
        ' Disabled controls are skipped, so their column keeps whatever value it already had.
        If Not Ctrl.Enabled Then Exit Sub
        ' TypeName matches the exact runtime type name, and any type other than ComboBox or
        ' CheckBox takes the TextBox path.
        Select Case TypeName(Ctrl)
            Case "ComboBox"
                AuxCombo = Ctrl
                DBTable(Column) = AuxCombo.Text
                Value = DBTable(Column)
                ' When the stored value differs from the combo text, ListBox_Set reselects the
                ' matching item, so the combo and the column agree.
                If StrComp(AuxCombo.Text, Value) <> 0 Then ListBox_Set(AuxCombo, Value)
            Case "CheckBox"
                AuxCheck = Ctrl
                ' Check boxes are stored as "S" when checked and "N" otherwise.
                DBTable(Column) = IIf(AuxCheck.Checked, "S", "N")
                ' Re-reads the stored flag, and setting Checked to its current value raises no
                ' second CheckedChanged, so the call from a CheckedChanged handler does not loop.
                AuxCheck.Checked = IIf(DBTable(Column) = "S", True, False)
            Case Else
                AuxText = Ctrl
                DBTable(Column) = AuxText.Text
                Value = DBTable(Column)
                ' The text box is rewritten only when DBTable stored something other than what was
                ' typed.
                If StrComp(AuxText.Text, Value) <> 0 Then AuxText.Text = Value
        End Select
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  ListBox_Set
    '  Return True on success
    '----------------------------------------------------------------------------------------------------------
    Function ListBox_Set(ByVal cbo As Object, ByVal Value As String, Optional ByVal ShowError As Boolean = True) As Boolean
        ' Puts Value into a combo box through late binding and returns True when the combo ends up
        ' showing it, or when Value is empty.
        Dim i As Integer
        ' No change is needed when the combo already shows the value.
        If cbo.Text = Value Then
            ListBox_Set = True
            Exit Function
        End If
        ' Editable combos accept any text, so the value is set directly without searching the
        ' items.
        If cbo.DropDownStyle <> ComboBoxStyle.DropDownList Then
            cbo.Text = Value
            Return True
        End If
        ' For DropDownList combos the items are searched without regard to case; for example,
        ' "cliente" selects an item displayed as "Cliente".
        For i = 0 To cbo.Items.Count - 1
            If StrComp(cbo.GetItemText(cbo.Items(i)), Value, vbTextCompare) = 0 Then
                cbo.SelectedIndex = i
                Return True
            End If
        Next
        ' When nothing matches, the selection is cleared, and an empty Value still counts as
        ' success.
        cbo.SelectedIndex = -1
        ListBox_Set = (Len(Value) = 0)
        ' The error message appears only for a non-empty value that matches no item, and only when
        ' ShowError is True.
        If (ShowError And Len(Value) > 0) Then
            MsgBox("Valor '" & Value & "' inválido para seleccionar lista en formulario", vbCritical)
        End If
    End Function
#End Region

#Region " Evento Click "
    '----------------------------------------------------------------------------------------------------------
    '  CmdPreview
    '----------------------------------------------------------------------------------------------------------
    Private Sub CmdPreView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPreView.Click
        ' Shares the preview path with the menu item that calls the same method.
        Exec_Report_Preview()
    End Sub
    ''' <summary>
    ''' Builds the report from DBTable's current filters and shows it in a modal FormView.
    ''' </summary>
    Private Sub Exec_Report_Preview()
        Dim f As FormView
        Dim ErrorCode As Long
        Cursor.Current = Cursors.WaitCursor
        ' The report name comes from the format selected in DD_Format, so it must be set before
        ' CR_ProcessReport runs.
        DBTable.reportName = DD_Format.Text
        ' When the report uses periods, both the start and the end period must be filled in before
        ' processing.
        If DBTable.EtiPeriodo AndAlso (DBTable.Periodo = "" Or DBTable.Periodof = "") Then
            MsgBox("Debe seleccionar los periodos a procesar", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' A return of 0 means the report is ready, -1 fails without a message, and any other code
        ' is shown to the user.
        ErrorCode = DBTable.CR_ProcessReport()
        If ErrorCode = 0 Then
            f = New FormView
            f.View.ReportSource = DBTable.Report
            ' ShowDialog blocks until the viewer closes, and only then is the cursor reset.
            f.ShowDialog()
            Cursor.Current = Cursors.Default
        Else
            Cursor.Current = Cursors.Default
            If ErrorCode <> -1 Then MsgBox("Error al ejecutar ProcessReport (" & ErrorCode & ")", MsgBoxStyle.Critical)
        End If
    End Sub

    '--------------------------------------------------------------------------------------------
    '   Verificar Version
    '--------------------------------------------------------------------------------------------
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        'Nueva Forma 07-08-2012
        Dim ObtieneVersion As New ObtieneVersion
        Dim Clase As New ObtieneVersion
        Dim RutaEjecutable As String = ""
        Try
            ' Passes the full path of the running assembly to Get_ParametrosHelp along with the
            ' application name and version strings.
            RutaEjecutable = System.Reflection.Assembly.GetExecutingAssembly.Location
            With ObtieneVersion
                ' The version dialog opens only when Get_ParametrosHelp returns True, and any
                ' exception is shown in a message box instead.
                If .Get_ParametrosHelp(StrAplicacion, RutaEjecutable, "Comercial", StrVersAplicacion) Then
                    ObtieneVersion.ShowDialog()
                End If
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region " Evento TextChange, LostFocus "
    '----------------------------------------------------------------------------------------------------------
    '  ChkTipoDocto_CheckedChanged
    '  Length=1
    '----------------------------------------------------------------------------------------------------------
    Private Sub ChkTipoDocto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkTipoDocto.CheckedChanged
        ' Stores the check box as "S" or "N" in fhc_CFGColocaTipodocto each time it is checked or
        ' unchecked.
        Control2Table(DBTable.fhc_Columns.fhc_CFGColocaTipodocto, ChkTipoDocto)
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  TxtNroDoctoFin_LostFocus
    '  Length=15
    '----------------------------------------------------------------------------------------------------------
    Private Sub TxtNroDoctoFin_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtNroDoctoFin.LostFocus
        ' The upper document number is pushed to DBTable when the box loses focus, and
        ' Control2Table writes back any value DBTable changes.
        Control2Table(DBTable.fhc_Columns.fhc_NroDoctoFin, TxtNroDoctoFin)
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  TxtNroDoctoIni_LostFocus
    '  Length=15
    '----------------------------------------------------------------------------------------------------------
    Private Sub TxtNroDoctoIni_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtNroDoctoIni.LostFocus
        ' Same as the upper bound, for fhc_NroDoctoIni.
        Control2Table(DBTable.fhc_Columns.fhc_NroDoctoIni, TxtNroDoctoIni)
    End Sub
#End Region

#Region " Evento CheckedChange "
    '----------------------------------------------------------------------------------------------------------
    '   check incluir filtros ok
    '----------------------------------------------------------------------------------------------------------
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
        ' IncFiltros mirrors the check box on every change.
        If Check1.Checked = True Then
            DBTable.IncFiltros = True
        Else
            DBTable.IncFiltros = False
        End If
    End Sub
#End Region

#Region " Evento SelectedIndexChanged "
    '----------------------------------------------------------------------------------------------------------
    '  CboClasi_SelectedIndexChanged
    '----------------------------------------------------------------------------------------------------------
    Private Sub CboClasi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboClasi.SelectedIndexChanged
        ' The index is copied into CboClasiaux and that combo's text is stored, so both combos
        ' must list their items in the same order.
        CboClasiaux.SelectedIndex = CboClasi.SelectedIndex
        Control2Table(DBTable.fhc_Columns.fhc_AnalIni, CboClasiaux)
        ' TipoCtaCte holds the classification text only for "Cliente" or "Proveedor", and is
        ' cleared for any other choice.
        If CboClasi.Text = "Cliente" Or CboClasi.Text = "Proveedor" Then
            DBTable.TipoCtaCte = CboClasi.Text
        Else
            DBTable.TipoCtaCte = ""
        End If
    End Sub
#End Region

#Region " Evento Lostfocus "
    '----------------------------------------------------------------------------------------------------------
    '  TxtTipoProd_LostFocus
    '  Length=3
    '----------------------------------------------------------------------------------------------------------
    Private Sub TxtTipoProd_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtTipoProd.LostFocus
        ' Stores the product type in fhc_TipoProd when the box loses focus.
        Control2Table(DBTable.fhc_Columns.fhc_TipoProd, TxtTipoProd)
    End Sub
#End Region



    '----------------------------------------------------------------------------------------------------------
    '  CmdImprimir
    '----------------------------------------------------------------------------------------------------------
    Private Sub CmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdImprimir.Click
        ' Shares the print path with MenuItem6.
        Exec_Report_Printer()
    End Sub

    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub Exec_Report_Printer()
        ' Builds the report like the preview path, then asks for a printer and sends the report to
        ' it.
        Dim ErrorCode As Long
        ' A fresh PrinterSettings object starts the print dialog on the default printer rather
        ' than on any earlier choice.
        Dim Buffer As New System.Drawing.Printing.PrinterSettings

        Cursor.Current = Cursors.WaitCursor
        DBTable.reportName = DD_Format.Text
        ' Same period check as the preview path, with a different message.
        If DBTable.EtiPeriodo AndAlso (DBTable.Periodo = "" Or DBTable.Periodof = "") Then
            MsgBox("Debe ingresar el filtro de periodos", MsgBoxStyle.Information)
            Exit Sub
        End If
        ErrorCode = DBTable.CR_ProcessReport()
        If ErrorCode = 0 Then
            PrintDialog1.PrinterSettings = Buffer
            ' Cancelling the dialog prints nothing, although the report has already been
            ' processed.
            If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Buffer = PrintDialog1.PrinterSettings
                ' Only the printer name is taken from the dialog; the copy count and page range
                ' come from the fixed arguments on the next line.
                DBTable.Report.PrintOptions.PrinterName = Buffer.PrinterName
                ' Prints one collated copy, and a start page and end page of 0 and 0 print all
                ' pages.
                DBTable.Report.PrintToPrinter(1, True, 0, 0)
                Cursor.Current = Cursors.Default
            Else
                Cursor.Current = Cursors.Default
            End If
        Else
            Cursor.Current = Cursors.Default
            If ErrorCode <> -1 Then MsgBox("Error al ejecutar ProcessReport (" & ErrorCode & ")", MsgBoxStyle.Critical)
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  RdCerrado_CheckedChanged
    '----------------------------------------------------------------------------------------------------------
    Private Sub RdCerrado_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdCerrado.CheckedChanged
        ' CheckedChanged fires both when the button becomes checked and when it becomes unchecked,
        ' and this handler sets BoCerrado to True in either case.
        DBTable.BoCerrado = True
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  RdAbierto_CheckedChanged
    '----------------------------------------------------------------------------------------------------------
    Private Sub RdAbierto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdAbierto.CheckedChanged
        ' Sets BoCerrado to False on any check state change of RdAbierto.
        DBTable.BoCerrado = False
    End Sub

    Private Sub ChkUbicacion_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUbicacion.CheckedChanged
        ' ColocaUbicacion mirrors the check box on every change.
        If ChkUbicacion.Checked = True Then
            DBTable.ColocaUbicacion = True
        Else
            DBTable.ColocaUbicacion = False
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Hands DBTable to the advanced options form and calls AvanzadoStart before showing the
        ' form modally.
        Dim Cls As New frmAvanzado
        Cls.dbtable = DBTable
        With Cls
            .AvanzadoStart()
            .ShowDialog()
        End With
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Prints through the same path as CmdImprimir.
        Exec_Report_Printer()
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        ' Hides the form and then disposes it, which closes the window and releases its controls.
        Me.Hide()
        Me.Dispose()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' Previews through the same path as CmdPreView.
        Exec_Report_Preview()
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ' Opens the help file with command 15 and the context number from HelpContextID.
        Dim Res As Long
        Dim ArchivoHelp As String
        Dim AppName As String

        ' Removes the file name from the assembly path; the extra 5 covers the backslash and
        ' ".exe", so for example C:\Apps\Rep.exe with StrAplicacionExe "Rep" loses 8 characters
        ' and gives C:\Apps.
        AppName = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))
        ArchivoHelp = AppName & "\" & HelpFile
        ' Val turns HelpContextID into a number and returns 0 for text that does not start with
        ' digits.
        Res = HTMLHelp_BaseCall(0, ArchivoHelp, 15, Val(HelpContextID))
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        ' Same help file location as MenuItem14, but with command 2 and context 0.
        Dim Res As Long
        Dim ArchivoHelp As String
        Dim AppName As String

        AppName = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))
        ArchivoHelp = AppName & "\" & HelpFile
        ' The return value is stored in Res but not checked.
        Res = HTMLHelp_BaseCall(0, ArchivoHelp, 2, Val(0))
    End Sub
    '----------------------------------------------------------------------------------------------------------
    '  Menu
    '----------------------------------------------------------------------------------------------------------
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ' Same help file location again, with command 0 and context 0.
        Dim Res As Long
        Dim ArchivoHelp As String
        Dim AppName As String

        AppName = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))
        ArchivoHelp = AppName & "\" & HelpFile
        Res = HTMLHelp_BaseCall(0, ArchivoHelp, 0, Val(0))
    End Sub

#Region " Evento KeyDown "
    ''' <summary>
    ''' Pressing F8 in a box runs the same handler as its F8 button, passing the KeyEventArgs as the
    ''' EventArgs; other keys are ignored.
    ''' </summary>
    Private Sub TxtClaseDocto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtClaseDocto.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ClaseDocto_Click(sender, e)
        End If
    End Sub
    Private Sub TxtTipoDocto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTipoDocto.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8TipoDocto_Click(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' The document number boxes open their lookups through F8NroDoctoIni_Click and
    ''' F8NroDoctoFin_Click.
    ''' </summary>
    Private Sub TxtNroDoctoIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtNroDoctoIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8NroDoctoIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtNroDoctoFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtNroDoctoFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8NroDoctoFin_Click(sender, e)
        End If
    End Sub
    Private Sub TxtClaseFol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtClaseFol.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ClaseFol_Click(sender, e)
        End If
    End Sub
    Private Sub txtCliProv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliProv.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8Cliprov_Click(sender, e)
        End If
    End Sub
    Private Sub TxtTipoProd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTipoProd.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8TipoProd_Click(sender, e)
        End If
    End Sub
    Private Sub txtProdIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProdIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProdIni_Click(sender, e)
        End If
    End Sub
    Private Sub txtProdFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProdFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProdFin_Click(sender, e)
        End If
    End Sub
    Private Sub TxtCtacteIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCtacteIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CtacteIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtCtacteFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCtacteFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CtacteFin_Click(sender, e)
        End If
    End Sub
    Private Sub TxtProvIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtProvIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProvIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtProvFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtProvFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProvFin_Click(sender, e)
        End If
    End Sub
    Private Sub TxtCentroCini_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCentroCini.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CentroCini_Click(sender, e)
        End If
    End Sub
    Private Sub TxtCentroCFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCentroCFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CentroCFin_Click(sender, e)
        End If
    End Sub
    Private Sub TxtVendIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtVendIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8VendIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtVendFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtVendFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8VendFin_Click(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' F8 here runs F8CompraIni_Click, which queries Gen_Tabcod and may change TxtCompraIni while
    ''' the box still has focus.
    ''' </summary>
    Private Sub TxtCompraIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCompraIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CompraIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtCompraFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCompraFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8CompraFin_Click(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' F8 in the local boxes runs the LOCAL lookups.
    ''' </summary>
    Private Sub TxtLocalIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtLocalIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8LocalIni_Click(sender, e)
        End If
    End Sub
    Private Sub TxtLocalFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtLocalFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8LocalFin_Click(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' F8 in TxtZonaIni opens the ZONA lookup for the lower zone bound.
    ''' </summary>
    Private Sub TxtZonaIni_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtZonaIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ZonaIni_Click(sender, e)
        End If
    End Sub
#End Region

End Class
