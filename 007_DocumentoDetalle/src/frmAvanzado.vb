' A dialog that edits up to two filter criteria, each a concept, a condition and a value, joined
' by a logical choice, all held in the DBTable object the caller assigns to dbtable. The caller
' must set dbtable and then call AvanzadoStart, which fills the combos from dbtable.ListValue and
' sets which controls start enabled. Each control then writes its value back through Control2Table
' when it loses focus or its selection changes. F8 lookups fill the value boxes, and closing
' checks that each chosen concept has a condition. The skin is applied once, on the first paint
' after construction.
Imports SYSADEX.Framework
Public Class frmAvanzado

#Region "Rutinas Facing, por favor, no borrar"
    Private Shared oCambioFacing As cambioFacingCore

    ''' <summary>
    ''' Shared across instances; the constructor sets it back to True so each new form is reskinned
    ''' on its first paint.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        ' Paint fires repeatedly, so this flag keeps setFacingWinForm to a single run per
        ' construction.
        If bCambiarSkin = False Then
            Exit Sub
        End If
        bCambiarSkin = False
        Dim sFont As String
        sFont = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, sFont, Nothing)
    End Sub

    Public Sub New()
        bCambiarSkin = True
        ' Llamada necesaria para el Diseñador de Windows Forms.
        IniciarSkin()

        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Private Sub frmAvanzado_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

#End Region

    Public dbtable As DBTable

    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerrar.Click
        ' A concept other than "(Ninguno)" needs a condition. Both operands of And are always
        ' evaluated.
        If cboConceptoA.Text <> "(Ninguno)" And (cboCondicionA.Text = "") Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionA.Focus()
            Exit Sub
        End If
        If cboConceptoB.Text <> "(Ninguno)" And (cboCondicionB.Text = "") Then
            MsgBox("Se debe seleccionar condición.", MsgBoxStyle.Exclamation, "Raltaren ERP - Comercial")
            cboCondicionB.Focus()
            Exit Sub
        End If

        ' Closing a dialog shown with ShowDialog keeps the instance alive. The fields were written
        ' to dbtable as each control lost focus.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Needs dbtable assigned first, since every step below reads from it.
    ''' </summary>
    Public Sub AvanzadoStart()
        StatusBar1.Panels.Add("ficha1")
        With StatusBar1.Panels.Add("ficha2")
            .AutoSize = StatusBarPanelAutoSize.Contents
        End With
        StatusBar1.Panels.Item(1).Text = MyAudit.NombreEmpresa
        ' Panel 1 sizes itself to the company name, and panel 0 takes the rest of 520. For
        ' example, a 120-wide panel 1 leaves 400 for panel 0.
        StatusBar1.Panels.Item(0).Width = 520 - StatusBar1.Panels.Item(1).Width

        Dim mli As Object
        mli = dbtable.ListValue(DBTable.fhc_Columns.fhc_CondicionB)
        ListBox_Load(cboCondicionB, mli)

        mli = dbtable.ListValue(DBTable.fhc_Columns.fhc_CondicionA)
        ListBox_Load(cboCondicionA, mli)

        mli = dbtable.ListValue(DBTable.fhc_Columns.fhc_ConceptoB)
        ListBox_Load(cboConceptoB, mli)

        mli = dbtable.ListValue(DBTable.fhc_Columns.fhc_ConceptoA)
        ListBox_Load(cboConceptoA, mli)

        ' An empty concept is replaced by the "(Ninguno)" entry so the combo shows it and the
        ' later comparisons against that text apply.
        If dbtable.ConceptoA = "" Then
            dbtable.ConceptoA = "(Ninguno)"
        End If
        If dbtable.ConceptoB = "" Then
            dbtable.ConceptoB = "(Ninguno)"
        End If
        ListBox_Set(Me.cboConceptoA, dbtable.ConceptoA, True)
        ListBox_Set(Me.cboConceptoB, dbtable.ConceptoB, True)
        ' The condition combo opens enabled when a condition is already stored or a real concept
        ' is chosen.
        Me.cboCondicionA.Enabled = Len(dbtable.CondicionA) > 0 Or dbtable.ConceptoA <> "(Ninguno)"
        ListBox_Set(Me.cboCondicionA, dbtable.CondicionA, True)
        Me.optLogico.Enabled = Me.txtValorA.Enabled
        Me.optLogico1.Enabled = Me.txtValorA.Enabled
        Me.cboConceptoB.Enabled = Me.txtValorA.Enabled

        Me.cboCondicionB.Enabled = Len(dbtable.CondicionB) > 0 Or dbtable.ConceptoB <> "(Ninguno)"

        ListBox_Set(Me.cboCondicionB, dbtable.CondicionB, True)
        Me.txtValorA.Enabled = Len(dbtable.ValorA) > 0 Or dbtable.CondicionA <> ""
        Me.txtValorA.Text = dbtable.ValorA
        Me.txtValorB.Enabled = Len(dbtable.ValorB) > 0 Or dbtable.CondicionB <> ""
        Me.txtValorB.Text = dbtable.ValorB

        If dbtable.Logico = True Then
            Me.optLogico.Checked = True
            Me.optLogico1.Checked = False
        Else
            Me.optLogico.Checked = False
            Me.optLogico1.Checked = True
        End If
        ' This overrides the earlier assignment, so the second option follows cboConceptoB's
        ' enabled state.
        Me.optLogico1.Enabled = Me.cboConceptoB.Enabled
    End Sub

    ''' <summary>
    ''' Choosing "(Ninguno)" for concept A clears the whole chain: condition A, value A, condition
    ''' B, concept B and value B.
    ''' </summary>
    Private Sub cboConceptoA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConceptoA.LostFocus
        F8Cons.Visible = IIf(cboConceptoA.Text = "(Ninguno)", False, True)
        If cboConceptoA.Text = "(Ninguno)" Then
            cboCondicionA.SelectedIndex = -1
            ' These writes run before the Enabled assignments below, while the controls are still
            ' enabled. Control2Table skips disabled controls, so disabling them first would leave
            ' the old values in dbtable.
            Control2Table(DBTable.fhc_Columns.fhc_CondicionA, Me.cboCondicionA)
            txtValorA.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorA, Me.txtValorA)
            cboCondicionB.SelectedIndex = -1
            Control2Table(DBTable.fhc_Columns.fhc_CondicionB, Me.cboCondicionB)
            cboConceptoB.Text = "(Ninguno)"
            Control2Table(DBTable.fhc_Columns.fhc_ConceptoB, Me.cboConceptoB)
            txtValorB.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorB, Me.txtValorB)

        End If
        ' Index 0 disables the dependent controls. No selection (-1) leaves them enabled.
        Me.cboCondicionA.Enabled = (cboConceptoA.SelectedIndex <> 0)
        Me.txtValorA.Enabled = (cboConceptoA.SelectedIndex <> 0)
        Me.optLogico.Enabled = (cboConceptoA.SelectedIndex <> 0)
        Me.optLogico1.Enabled = (cboConceptoA.SelectedIndex <> 0)
        Me.cboConceptoB.Enabled = Me.cboConceptoA.SelectedIndex <> 0


        Control2Table(DBTable.fhc_Columns.fhc_ConceptoA, Me.cboConceptoA)
    End Sub

    ''' <summary>
    ''' Copies one control's value into the given dbtable column, then reads the column back and
    ''' puts any differing stored value into the control.
    ''' </summary>
    Private Sub Control2Table(ByVal Column As DBTable.fhc_Columns, ByRef Ctrl As Control)
        Dim Nxt As Boolean
        Dim NmeCtrl As String
        Dim mycombo As ComboBox
        Dim mychk As CheckBox
        Dim mytxt As TextBox
        Dim mycaption As String

        Nxt = Ctrl.Enabled
        ' Disabled controls are never written, so clearing a disabled control leaves dbtable
        ' unchanged.
        If Nxt = False Then
            Exit Sub
        End If
        ' Dispatches on the runtime type name. Any type other than ComboBox or CheckBox is treated
        ' as a TextBox.
        NmeCtrl = TypeName(Ctrl)
        Select Case NmeCtrl
            Case "ComboBox"
                mycombo = Ctrl
                dbtable(Column) = mycombo.Text
                mycaption = dbtable(Column)
                If StrComp(mycombo.Text, mycaption) <> 0 Then
                    ListBox_Set(mycombo, mycaption, True)
                End If
            Case "CheckBox"
                mychk = Ctrl
                ' Check boxes are stored as "S" or "N". Any stored value other than "S" reads back
                ' as unchecked.
                dbtable(Column) = IIf(mychk.Checked, "S", "N")
                mychk.Checked = IIf(dbtable(Column) = "S", True, False)
            Case Else
                mytxt = Ctrl
                dbtable(Column) = mytxt.Text
                mycaption = dbtable(Column)
                If StrComp(mytxt.Text, mycaption) <> 0 Then
                    mytxt.Text = mycaption
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Forwarding to the LostFocus handler writes the selection to dbtable at once. It also runs
    ''' when code changes the selection.
    ''' </summary>
    Private Sub cboConceptoA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConceptoA.SelectedIndexChanged
        cboConceptoA_LostFocus(sender, e)
    End Sub
    Private Sub F8Cons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Cons.Click

        Dim ConsF8() As String
        ' ReDim gives five slots (0 to 4); only slot 1 is used, as the chosen value.
        ReDim ConsF8(4)
        Dim Parametro, key As String
        ' "Ubicacion" uses its own lookup key with just the company as its parameter, then
        ' returns.
        If cboConceptoA.Text = "Ubicacion" Then
            If Call_ConsF8("Ubicacion", "COMERCIAL.QRY", MyAudit.empresa, ConsF8) Then
                Me.txtValorA.Text = ConsF8(1)
                dbtable.ValorA = ConsF8(1)
                On Error Resume Next
                Me.txtValorA.Focus()
            End If
            Exit Sub
        End If
        If cboConceptoA.Text = "PrecioVenta" Then
            Parametro = " AND costeable = 'S'"
        End If
        key = "LISTAPRECIO_" & cboConceptoA.Text
        ' For other concepts the key is "LISTAPRECIO_" plus the concept and the parameter is
        ' concept#company#extra. For "PrecioVenta" the extra is " AND costeable = 'S'"; otherwise
        ' Parametro is Nothing and concatenates as empty, giving "Concept#company#".
        If Call_ConsF8(key, "COMERCIAL.QRY", cboConceptoA.Text & "#" & MyAudit.empresa & "#" & Parametro, ConsF8) Then
            Me.txtValorA.Text = ConsF8(1)
            ' Written to dbtable directly, so the value is stored even when txtValorA is disabled.
            dbtable.ValorA = ConsF8(1)
            ' Any error from setting focus is ignored.
            On Error Resume Next
            Me.txtValorA.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors F8Cons_Click for the second criterion, filling txtValorB and ValorB.
    ''' </summary>
    Private Sub F8ConsB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ConsB.Click

        Dim ConsF8() As String
        ReDim ConsF8(4)
        Dim Parametro, key As String
        If cboConceptoB.Text = "Ubicacion" Then
            If Call_ConsF8("Ubicacion", "COMERCIAL.QRY", MyAudit.empresa, ConsF8) Then
                Me.txtValorB.Text = ConsF8(1)
                dbtable.ValorB = ConsF8(1)
                On Error Resume Next
                Me.txtValorB.Focus()
            End If
            Exit Sub
        End If
        If cboConceptoB.Text = "PrecioVenta" Then

            Parametro = " AND costeable = 'S'"
        End If
        key = "LISTAPRECIO_" & cboConceptoB.Text
        If Call_ConsF8(key, "COMERCIAL.QRY", cboConceptoB.Text & "#" & MyAudit.empresa & "#" & Parametro, ConsF8) Then
            Me.txtValorB.Text = ConsF8(1)
            dbtable.ValorB = ConsF8(1)
            On Error Resume Next
            Me.txtValorB.Focus()
        End If
    End Sub

    Private Sub cboConceptoB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConceptoB.SelectedIndexChanged
        cboConceptoB_LostFocus(sender, e)
    End Sub
    Private Sub cboConceptoB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConceptoB.LostFocus
        ' Unlike concept A, the lookup button for B is also hidden for "PrecioVenta".
        F8ConsB.Visible = IIf(cboConceptoB.Text = "(Ninguno)" Or cboConceptoB.Text = "PrecioVenta", False, True)
        Me.cboCondicionB.Enabled = (cboConceptoB.SelectedIndex <> 0)
        ' Clearing value B and condition B before the Enabled assignment below keeps them
        ' writable. Only condition B and value B are cleared here, while concept A is left alone.
        If cboConceptoB.Text = "(Ninguno)" Then
            txtValorB.Text = ""
            Control2Table(DBTable.fhc_Columns.fhc_ValorB, Me.txtValorB)
            cboCondicionB.SelectedIndex = -1
            Control2Table(DBTable.fhc_Columns.fhc_CondicionB, Me.cboCondicionB)
        End If
        Me.txtValorB.Enabled = (cboConceptoB.SelectedIndex <> 0)
        Control2Table(DBTable.fhc_Columns.fhc_ConceptoB, Me.cboConceptoB)
    End Sub

    Private Sub cboCondicionA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCondicionA.SelectedIndexChanged
        cboCondicionA_LostFocus(sender, e)
    End Sub

    Private Sub cboCondicionB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCondicionB.SelectedIndexChanged
        cboCondicionB_LostFocus(sender, e)
    End Sub
    Private Sub txtValorA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValorA.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ValorA, Me.txtValorA)
    End Sub

    Private Sub txtValorB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValorB.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ValorB, Me.txtValorB)
    End Sub

    Private Sub cboCondicionB_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCondicionB.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CondicionB, Me.cboCondicionB)
    End Sub
    Private Sub cboCondicionA_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCondicionA.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CondicionA, Me.cboCondicionA)
    End Sub

    Private Sub optLogico_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLogico.CheckedChanged
        optLogico_LostFocus(sender, e)
    End Sub
    ''' <summary>
    ''' Only sets True; a radio button losing its check is ignored, and optLogico1_CheckedChanged
    ''' sets False.
    ''' </summary>
    Private Sub optLogico_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLogico.LostFocus
        If optLogico.Checked = True Then dbtable.Logico = True

    End Sub
    Private Sub optLogico1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogico1.CheckedChanged
        If optLogico1.Checked = True Then dbtable.Logico = False

    End Sub

    ''' <summary>
    ''' F8 in a value box runs the same lookup as the button, with the key event passed as the
    ''' sender's arguments.
    ''' </summary>
    Private Sub txtValorA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValorA.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8Cons_Click(sender, e)
        End If
    End Sub

    Private Sub txtValorB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValorB.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ConsB_Click(sender, e)
        End If
    End Sub
End Class
