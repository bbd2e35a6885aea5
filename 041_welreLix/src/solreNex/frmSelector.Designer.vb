Namespace solreNex
Partial Class frmSelector
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdInvSel As System.Windows.Forms.Button
    Friend WithEvents cmdSelTodo As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents lstLista As System.Windows.Forms.ListView

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdInvSel = New System.Windows.Forms.Button
        Me.cmdSelTodo = New System.Windows.Forms.Button
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.lstLista = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'cmdInvSel
        '
        Me.cmdInvSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdInvSel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdInvSel.Location = New System.Drawing.Point(80, 128)
        Me.cmdInvSel.Name = "cmdInvSel"
        Me.cmdInvSel.Size = New System.Drawing.Size(64, 20)
        Me.cmdInvSel.TabIndex = 4
        Me.cmdInvSel.Text = "&Inv. Sel."
        '
        'cmdSelTodo
        '
        Me.cmdSelTodo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelTodo.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdSelTodo.Location = New System.Drawing.Point(8, 128)
        Me.cmdSelTodo.Name = "cmdSelTodo"
        Me.cmdSelTodo.Size = New System.Drawing.Size(64, 20)
        Me.cmdSelTodo.TabIndex = 5
        Me.cmdSelTodo.Text = "&Sel. Todo"
        '
        'cmdSalir
        '
        Me.cmdSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSalir.Location = New System.Drawing.Point(160, 152)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(75, 23)
        Me.cmdSalir.TabIndex = 6
        Me.cmdSalir.Text = "&Aceptar"
        '
        'lstLista
        '
        Me.lstLista.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLista.FullRowSelect = True
        Me.lstLista.Location = New System.Drawing.Point(8, 8)
        Me.lstLista.Name = "lstLista"
        Me.lstLista.Size = New System.Drawing.Size(224, 120)
        Me.lstLista.TabIndex = 7
        Me.lstLista.UseCompatibleStateImageBehavior = False
        Me.lstLista.View = System.Windows.Forms.View.Details
        '
        'frmSelector
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 182)
        Me.Controls.Add(Me.cmdInvSel)
        Me.Controls.Add(Me.cmdSelTodo)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.lstLista)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(256, 220)
        Me.Name = "frmSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSelector"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
