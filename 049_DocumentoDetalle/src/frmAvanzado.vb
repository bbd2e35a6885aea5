' Lets the user edit two rule sets held in dbtable, each made of a concept, a condition and a
' value, plus a Logico flag chosen with two radio buttons. AvanzadoStart must be called after
' dbtable is set. It fills the combos, tidies the stored values and decides which controls are
' enabled. After that, each LostFocus or change handler copies its control back into dbtable
' through Control2Table, and choosing "(Ninguno)" as a concept clears and disables the fields that
' depend on it. The F8 buttons or the F8 key run lookup queries that fill the value boxes, and
' closing is refused while a chosen concept has no condition.
Partial Public Class frmAvanzado
    Inherits System.Windows.Forms.Form
    Public dbtable As DBTable
    ''' <summary>
    ''' Shared by every instance; IniciarSkin must create it before CambioSkin uses it on Paint.
    ''' </summary>
    Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore
    ''' <summary>
    ''' Shared flag: the constructor sets it to True and the first Paint clears it, so the facing is
    ''' applied once rather than on every repaint.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    ' Inicializar el Skin por defecto
    Private Sub CambioSkin()

        If bCambiarSkin = False Then
            Exit Sub
        End If

        bCambiarSkin = False

        Dim sTextoOrbita As String = ""

        ' The facing is applied with white and an empty text; because the flag is already False,
        ' later repaints return before reaching this call.
        oCambioFacing.setFacingWinForm(Color.White, sTextoOrbita, Nothing)

    End Sub

    Public Sub New()
        Dim skinSettings As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        skinSettings.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf &
        "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf &
        "VALIDATE-CODE: YOUR-VALIDATE-CODE"

        ' Reset here because the flag is shared; without this, a second form would never get its
        ' facing, since an earlier form's first Paint already cleared it.
        bCambiarSkin = True
        ' Runs before InitializeComponent, so the facing object exists before any Paint can call
        ' CambioSkin.
        IniciarSkin()

        ' Llamada exigida por el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub frmAvanzado_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub

    ''' <summary>
    ''' Closing a dialog shown with ShowDialog keeps the form and its dbtable readable by the caller.
    ''' The check is repeated in FormClosing so closing from the title bar is blocked the same way.
    ''' </summary>
    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerrar.Click
        ' A concept other than "(Ninguno)" with an empty condition stops the close and moves focus
        ' to the missing combo.
        If cboConceptoA.Text <> "(Ninguno)" And cboCondicionA.Text = "" Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionA.Focus()
            Return
        End If

        If cboConceptoB.Text <> "(Ninguno)" And cboCondicionB.Text = "" Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionB.Focus()
            Return
        End If

        ' Close raises FormClosing, which runs the same checks again; they pass, because both were
        ' just verified.
        Me.Close()
    End Sub
    ''' <summary>
    ''' dbtable must be assigned first, since every step reads or writes it; call it once, because
    ''' each call adds two more status bar panels.
    ''' </summary>
    Public Sub AvanzadoStart()
        StatusBar1.Panels.Add("ficha1")
        StatusBar1.Panels.Add("ficha2").AutoSize = StatusBarPanelAutoSize.Contents

        StatusBar1.Panels(1).Text = MyAudit.NombreEmpresa
        ' Panel 1 sizes to its content and panel 0 takes the rest of a 520-pixel width; with panel
        ' 1 at 180, panel 0 gets 340.
        StatusBar1.Panels(0).Width = 520 - StatusBar1.Panels(1).Width


        StatusBar1.Panels(1).Text = MyAudit.NombreEmpresa

        '1.1.1.- Procesamiento de los listbox (Combos)
        ' ======================================================================
        ListBox_Load(Me.cboCondicionB, Me.dbtable.ListValue(DBTable.fhc_Columns.fhc_CondicionB))
        ListBox_Load(Me.cboCondicionA, Me.dbtable.ListValue(DBTable.fhc_Columns.fhc_CondicionA))

        ListBox_Load(Me.cboConceptoB, Me.dbtable.ListValue(DBTable.fhc_Columns.fhc_ConceptoB))
        ListBox_Load(Me.cboConceptoA, Me.dbtable.ListValue(DBTable.fhc_Columns.fhc_ConceptoA))

        ' An empty stored concept is shown as "(Ninguno)", the text the rest of the form treats as
        ' no concept.
        If Me.dbtable.ConceptoA = "" Then Me.dbtable.ConceptoA = "(Ninguno)"
        If Me.dbtable.ConceptoB = "" Then Me.dbtable.ConceptoB = "(Ninguno)"

        ' The Ubicacion concept and its condition and value are dropped unless BodIni equals
        ' BodFin; the location lookup in F8Cons_Click is filtered by BodIni alone.
        If Me.dbtable.ConceptoA = "Ubicacion" And (Me.dbtable.BodIni <> Me.dbtable.BodFin) Then
            Me.dbtable.ConceptoA = "(Ninguno)"
            Me.dbtable.CondicionA = ""
            Me.dbtable.ValorA = ""
        End If

        If Me.dbtable.ConceptoB = "Ubicacion" And (Me.dbtable.BodIni <> Me.dbtable.BodFin) Then
            Me.dbtable.ConceptoB = "(Ninguno)"
            Me.dbtable.CondicionB = ""
            Me.dbtable.ValorB = ""
        End If

        ListBox_Set(Me.cboConceptoA, Me.dbtable.ConceptoA, True)
        ListBox_Set(Me.cboConceptoB, Me.dbtable.ConceptoB, True)

        ' --- Informacion importante del Recordset [ A ]

        Me.cboCondicionA.Enabled = (Len(Me.dbtable.CondicionA) > 0) Or _
                                   (Me.dbtable.ConceptoA <> "(Ninguno)")

        ' The combo was enabled just above when a condition is already stored or a concept is
        ' chosen; concept "(Ninguno)" with an empty condition leaves it disabled.
        ListBox_Set(Me.cboCondicionA, Me.dbtable.CondicionA, True)
        Me.optLogico.Enabled = Me.txtValorA.Enabled
        Me.optLogico1.Enabled = Me.txtValorA.Enabled
        Me.cboConceptoB.Enabled = Me.txtValorA.Enabled

        ' --- Informacion de la tabla en cuestion [ B ]

        Me.cboCondicionB.Enabled = (Len(Me.dbtable.CondicionB) > 0) Or _
                                   (Me.dbtable.ConceptoB <> "(Ninguno)")

        ListBox_Set(Me.cboCondicionB, Me.dbtable.CondicionB, True)

        ' --- Informacion importante del Recordset [ A ]

        Me.txtValorA.Enabled = (Len(Me.dbtable.ValorA) > 0) Or (Me.dbtable.CondicionA <> "")
        ' The box was enabled above when a value is stored or a condition is set, so a stored
        ' value stays editable even without a condition.
        Me.txtValorA.Text = Me.dbtable.ValorA

        ' --- Informacion de la tabla en cuestion [ B ]

        Me.txtValorB.Enabled = (Len(Me.dbtable.ValorB) > 0) Or (Me.dbtable.CondicionB <> "")
        Me.txtValorB.Text = Me.dbtable.ValorB

        ' True selects optLogico and False selects optLogico1, so exactly one radio ends checked.
        If Me.dbtable.Logico = True Then
            optLogico.Checked = True
            optLogico1.Checked = False
        Else
            optLogico.Checked = False
            optLogico1.Checked = True
        End If
        ' Follows the enabled state of the B concept combo.
        optLogico1.Enabled = cboConceptoB.Enabled

    End Sub

    ''' <summary>
    ''' Hides the F8 button for "(Ninguno)" and, in that case, clears condition A, value A and the
    ''' whole B set in dbtable.
    ''' </summary>
    Private Sub cboConceptoA_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConceptoA.LostFocus

        Me.F8Cons.Visible = IIf(cboConceptoA.Text = "(Ninguno)", False, True)

        ' These clears run before the controls are disabled below; Control2Table skips disabled
        ' controls, so in the other order nothing would reach dbtable.
        If (cboConceptoA.Text = "(Ninguno)") Then
            cboCondicionA.SelectedIndex = -1 ' Limpiando
            Control2Table(DBTable.fhc_Columns.fhc_CondicionA, cboCondicionA)
            txtValorA.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorA, txtValorA)
            cboCondicionB.SelectedIndex = -1
            Control2Table(DBTable.fhc_Columns.fhc_CondicionB, cboCondicionB)
            cboConceptoB.Text = "(Ninguno)"
            Control2Table(DBTable.fhc_Columns.fhc_ConceptoB, cboConceptoB)
            txtValorB.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorB, txtValorB)
        End If

        ' Only index 0 disables the A fields; index -1, meaning no selection, leaves them enabled.
        cboCondicionA.Enabled = Not (cboConceptoA.SelectedIndex = 0)
        txtValorA.Enabled = Not (cboConceptoA.SelectedIndex = 0)
        optLogico.Enabled = Not (cboConceptoA.SelectedIndex = 0)
        optLogico1.Enabled = Not (cboConceptoA.SelectedIndex = 0)
        cboConceptoB.Enabled = Not (cboConceptoA.SelectedIndex = 0)

        ' The concept is written last, after the dependent fields have been updated.
        Control2Table(DBTable.fhc_Columns.fhc_ConceptoA, Me.cboConceptoA)

    End Sub
    ''' <summary>
    ''' Copies a control into its dbtable column, reads the column back and puts the stored value
    ''' into the control when it differs; disabled controls are skipped. Only the exact type names
    ''' ComboBox and CheckBox match, and any other control is converted to TextBox, which throws
    ''' InvalidCastException if it is not one.
    ''' </summary>
    Private Sub Control2Table(ByVal Column As DBTable.fhc_Columns, ByRef Ctrl As Control)
        If Ctrl.Enabled = False Then Exit Sub
        Dim Nombre As String = TypeName(Ctrl)
        If (Nombre = "ComboBox") Then
            Dim Cmb As ComboBox = Ctrl
            Me.dbtable(Column) = Cmb.Text ' Copiar de Combo a Tabla
            Dim Control = Me.dbtable(Column)
            ' StrComp returns 0 for equal text, so ListBox_Set runs only when dbtable holds
            ' something other than the combo's text.
            If StrComp(Cmb.Text, Control) Then
                ListBox_Set(Cmb, Control, True)
            End If
        ElseIf Nombre = "CheckBox" Then
            Dim Chk As CheckBox = Ctrl
            ' Check boxes are stored as "S" or "N", and the box is then set back from the stored
            ' value.
            Me.dbtable(Column) = IIf(Chk.Checked = True, "S", "N")
            Chk.Checked = IIf(Me.dbtable(Column) = "S", True, False)
        Else
            Dim txt As TextBox = Ctrl
            Me.dbtable(Column) = txt.Text
            Dim Control = Me.dbtable(Column)
            If StrComp(txt.Text, Control) Then
                txt.Text = Control
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the event so a list pick updates dbtable at once, without waiting for focus to
    ''' leave.
    ''' </summary>
    Private Sub cboConceptoA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConceptoA.SelectedIndexChanged
        cboConceptoA_LostFocus(sender, e)
    End Sub

    Private Sub F8Cons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Cons.Click
        ' Holds two slots, indexes 0 and 1; the lookup's chosen value is read from index 1.
        Dim arrResultado(1) As String
        '28-08-2015 se incorpora boton F8
        If cboConceptoA.Text = "Ubicacion" Then
            ' The parameter string joins the company and BodIni with "#"; on success the value
            ' goes to both the box and dbtable.ValorA.
            If Call_ConsF8("Ubicacion_Bodega", "COMERCIAL.QRY", MyAudit.empresa & "#" & Me.dbtable.BodIni, arrResultado) Then
                txtValorA.Text = arrResultado(1)
                Me.dbtable.ValorA = arrResultado(1)

                ' From here to the end of the procedure, runtime errors, such as one while
                ' focusing, are skipped.
                On Error Resume Next
                txtValorA.Focus()
            End If
            Exit Sub
        End If

        ' Para el caso que se deba llamar a un F8 con varias opciones de búsqueda, estas se detallan a continuación:
        If cboConceptoA.Text = "Serie" Then
            If Call_ConsF8("Producto_Serie", "COMERCIAL.QRY", cboConceptoA.Text & "#" & MyAudit.empresa, arrResultado) = True Then
                txtValorA.Text = arrResultado(1)
                Me.dbtable.ValorA = arrResultado(1)
                On Error Resume Next
                txtValorA.Focus()
            End If
            Exit Sub
        End If

        'Tema: Listas de precios
        Dim tipo_norma As String
        ' Extra filter text, passed as the third "#"-separated part of the price list lookup.
        tipo_norma = " AND costeable in('S','N','')"

        ' The query name is "LISTAPRECIO_" followed by the concept text, so each concept other
        ' than Ubicacion and Serie relies on a query of that name.
        If Call_ConsF8("LISTAPRECIO_" & cboConceptoA.Text, "COMERCIAL.QRY", cboConceptoA.Text & "#" & MyAudit.empresa & "#" & tipo_norma, arrResultado) Then
            txtValorA.Text = arrResultado(1)
            Me.dbtable.ValorA = arrResultado(1)
            On Error Resume Next
            txtValorA.Focus()
        End If
    End Sub

    Private Sub F8ConsB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ConsB.Click
        ' Unlike F8Cons_Click, this puts the picked value only in txtValorB; it reaches
        ' dbtable.ValorB when the box loses focus and Control2Table copies it.
        Dim arrResultado(4) As String
        Dim tipo_norma As String

        If cboConceptoB.Text = "Ubicacion" Then
            If Call_ConsF8("Ubicacion_Bodega", "COMERCIAL.QRY", MyAudit.empresa & "#" & Me.dbtable.BodIni, arrResultado) Then
                txtValorB.Text = arrResultado(1)
                On Error Resume Next
                txtValorB.Focus()
            End If
            Exit Sub
        End If

        If cboConceptoB.Text = "Serie" Then
            If Call_ConsF8("Producto_Serie", "COMERCIAL.QRY", cboConceptoB.Text & "#" & MyAudit.empresa, arrResultado) Then
                txtValorB.Text = arrResultado(1)
                On Error Resume Next
                txtValorB.Focus()
            End If
            Exit Sub
        End If

        tipo_norma = " AND costeable in('S','N','')"

        If Call_ConsF8("LISTAPRECIO_" & cboConceptoB.Text, "COMERCIAL.QRY", cboConceptoB.Text & "#" & MyAudit.empresa & "#" & tipo_norma, arrResultado) Then
            txtValorB.Text = arrResultado(1)
            On Error Resume Next
            txtValorB.Focus()
        End If

    End Sub

    Private Sub cboConceptoB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConceptoB.SelectedIndexChanged
        cboConceptoB_LostFocus(sender, e)
    End Sub

    Private Sub cboConceptoB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConceptoB.LostFocus
        ' No lookup is offered for "(Ninguno)" or PrecioVenta.
        F8ConsB.Visible = IIf((cboConceptoB.Text = "(Ninguno)") Or _
                              (cboConceptoB.Text = "PrecioVenta"), _
                              False, _
                              True)

        cboCondicionB.Enabled = Not (cboConceptoB.SelectedIndex = 0)



        ' The condition is cleared directly in dbtable because cboCondicionB may have just been
        ' disabled above, and Control2Table would skip it; for the same reason, the value is
        ' cleared before txtValorB is disabled below.
        If cboConceptoB.Text = "(Ninguno)" Then
            Me.txtValorB.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorB, Me.txtValorB)
            Me.cboCondicionB.SelectedIndex = -1
            Me.dbtable.CondicionB = ""
        End If

        txtValorB.Enabled = Not (cboConceptoB.SelectedIndex = 0)
        Control2Table(DBTable.fhc_Columns.fhc_ConceptoB, Me.cboConceptoB)
    End Sub

    Private Sub cboCondicionA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCondicionA.SelectedIndexChanged
        cboCondicionA_LostFocus(sender, e)

    End Sub

    Private Sub cboCondicionB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCondicionB.SelectedIndexChanged
        cboCondicionB_LostFocus(sender, e)
    End Sub

    ''' <summary>
    ''' Value A reaches dbtable only when its box loses focus; typing alone does not write it.
    ''' </summary>
    Private Sub txtValorA_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValorA.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ValorA, Me.txtValorA)
    End Sub

    Private Sub txtValorB_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValorB.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ValorB, Me.txtValorB)
    End Sub

    Private Sub cboCondicionB_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCondicionB.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CondicionB, Me.cboCondicionB)
    End Sub

    Private Sub cboCondicionA_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCondicionA.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CondicionA, Me.cboCondicionA)
    End Sub

    ''' <summary>
    ''' Only the radio that becomes checked writes Logico, so the uncheck event of its partner
    ''' changes nothing.
    ''' </summary>
    Private Sub optLogico_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogico.CheckedChanged
        optLogico_LostFocus(sender, e)
    End Sub

    Private Sub optLogico_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogico.LostFocus
        If optLogico.Checked = True Then
            Me.dbtable.Logico = True
        End If
    End Sub

    Private Sub optLogico1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogico1.CheckedChanged
        If optLogico1.Checked = True Then
            Me.dbtable.Logico = False
        End If
    End Sub

    ''' <summary>
    ''' F8 in the value box runs the same lookup as the button; other keys pass through unchanged.
    ''' </summary>
    Private Sub txtValorA_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValorA.KeyDown
        If e.KeyCode <> Keys.F8 Then Exit Sub
        F8Cons_Click(sender, e)
    End Sub

    Private Sub txtValorB_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValorB.KeyDown
        If e.KeyCode <> Keys.F8 Then Exit Sub
        F8ConsB_Click(sender, e)
    End Sub

    Private Sub frmAvanzado_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Checks A first, and with ElseIf only one missing condition is reported per close attempt;
    ''' e.Cancel keeps the form open.
    ''' </summary>
    Private Sub frmAvanzado_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If cboConceptoA.Text <> "(Ninguno)" And cboCondicionA.Text = "" Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionA.Focus()
            e.Cancel = True

        ElseIf cboConceptoB.Text <> "(Ninguno)" And cboCondicionB.Text = "" Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionB.Focus()
            e.Cancel = True
        End If
    End Sub
End Class
