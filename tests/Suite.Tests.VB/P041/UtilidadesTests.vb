Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit
Imports welreLix

''' <summary>
''' 041's helpers: the text file (File), the list fillers (uFlSetControls), the selection list
''' (solreNex.frmSelector) and the mapping of an object's properties to the controls whose Tag names
''' them (solreNex.UIAdapter).
''' </summary>
<Collection("P041 WinForms")>
Public Class UtilidadesTests

    ''' <summary>
    ''' Defaults give the values the UIAdapter test expects in its controls; the property names are
    ''' the ones the Tags name.
    ''' </summary>
    Public Class Cliente
        Public Property CLICOD As String = "C01"
        Public Property ACTIVO As Boolean = True
        Public Property ESTADO As String = "A"
        Public Property CUPO As Integer = 5
    End Class

    <Fact>
    Public Sub File_escribe_solo_abierto_y_save_agrega_lo_escrito_al_archivo()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "p041file" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim oFile As New welreLix.File
        oFile.init("Log", sDir, "log.txt")

        ' The first Nuevo returns True and a second call on the same file returns False.
        Assert.True(oFile.Nuevo())
        Assert.False(oFile.Nuevo())
        ' Writing is refused until Open.
        Assert.False(oFile.write("antes de abrir"))
        Assert.True(oFile.Open())
        Assert.True(oFile.write("linea 1"))
        Assert.True(oFile.write(New StringBuilder("linea 2")))
        ' Written lines are held until save, so the file still reads empty here.
        Assert.Equal("", oFile.Read().ToString())
        ' save appends each held line followed by a newline.
        Assert.True(oFile.save())
        Dim sEsperado As String = "linea 1" & Environment.NewLine & "linea 2" & Environment.NewLine
        Assert.Equal(sEsperado, oFile.Read().ToString())
        Assert.Equal(sEsperado, IO.File.ReadAllText(Path.Combine(sDir, "log.txt")))
        Assert.True(oFile.Clear())
        Assert.Equal("", IO.File.ReadAllText(Path.Combine(sDir, "log.txt")))
        Assert.True(oFile.Delete())
        Assert.False(IO.File.Exists(Path.Combine(sDir, "log.txt")))
        Directory.Delete(sDir)
    End Sub

    <Fact>
    Public Sub uFlSetControls_llena_la_lista_con_las_filas_elegidas_y_el_combo_con_el_defecto_primero()
        Dim oDs As New DataSet
        Dim oTabla As DataTable = oDs.Tables.Add()
        oTabla.Columns.Add("Codigo")
        oTabla.Columns.Add("Descripcion")
        oTabla.Rows.Add("01", "Uno")
        oTabla.Rows.Add("02", DBNull.Value)
        oTabla.Rows.Add("03", "Tres")

        Dim oLista As New ListView
        ' 'Descripcion;Codigo' orders the columns, 'Glosa:120;Cod' names them with an optional
        ' width after the colon, and {0, 2} picks rows 01 and 03.
        uFlSetControls.LoadListView(oDs, oLista, "Descripcion;Codigo", "Glosa:120;Cod", New Integer() {0, 2})
        Assert.Equal({"Glosa", "Cod"}, oLista.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
        Assert.Equal(120, oLista.Columns(0).Width)
        Assert.Equal({"Uno|01", "Tres|03"}, oLista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray())
        ' With no field list every column shows, in the table's order.
        uFlSetControls.LoadListView(oDs, oLista)
        ' Reloading the same ListView replaces its items, and the DBNull description of 02 shows
        ' as an empty subitem.
        Assert.Equal({"01|Uno", "02|", "03|Tres"}, oLista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToArray())

        Dim oCombo As New ComboBox
        uFlSetControls.LoadListControl(oCombo, oDs, "01", "(Todos)")
        ' DataSource is this ArrayList itself, so ResetListControl's clearing shows in aItems.
        Dim aItems As ArrayList = oCombo.DataSource
        Assert.Equal({"01=(Todos)", "02=02", "03=Tres"},
                     aItems.Cast(Of welreLix.valsaVik.cCodDesc).Select(Function(c) c.Codigo & "=" & c.Descripcion).ToArray())
        Assert.Equal("Descripcion", oCombo.DisplayMember)
        uFlSetControls.ResetListControl(oCombo)
        Assert.Empty(aItems)
        Assert.Null(oCombo.DataSource)

        ' Other column names are read for the items; the combo still binds the item's own members.
        oTabla.Columns(0).ColumnName = "Cod"
        oTabla.Columns(1).ColumnName = "Nombre"
        ' A shown form gives the combo a binding context, without which SelectedValue stays unset.
        Dim oForm As New Form
        oForm.Controls.Add(oCombo)
        oForm.Show()
        ' After the renaming, the last two arguments tell LoadListControl which columns hold the
        ' code and the description.
        uFlSetControls.LoadListControl(oCombo, oDs, "", "", "Cod", "Nombre")
        oCombo.SelectedIndex = 2
        Assert.Equal("03", oCombo.SelectedValue)
        Assert.Equal("Tres", oCombo.Text)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub frmSelector_lista_las_filas_y_devuelve_las_marcadas_al_aceptar()
        Dim oDs As New DataSet
        Dim oTabla As DataTable = oDs.Tables.Add()
        oTabla.Columns.Add("Codigo")
        oTabla.Rows.Add("01")
        oTabla.Rows.Add("02")
        Dim oForm As New solreNex.frmSelector
        oForm.SetForm(oDs, "Elegir", "Codigo", "Cod")
        oForm.Show()
        Dim oLista As ListView = CType(oForm.Controls.Find("lstLista", True)(0), ListView)
        Assert.Equal(2, oLista.Items.Count)
        Dim aSeleccion As ArrayList = Nothing
        ' Before cmdSalir and with nothing checked, GetSelection returns False.
        Assert.False(oForm.GetSelection(aSeleccion))

        oLista.Items(1).Checked = True
        CType(oForm.Controls.Find("cmdSalir", True)(0), Button).PerformClick()

        Assert.True(oForm.GetSelection(aSeleccion))
        ' The selection holds the index of the checked row, not its code.
        Assert.Equal({1}, aSeleccion.ToArray())
    End Sub

    <Fact>
    Public Sub UIAdapter_lleva_las_propiedades_a_los_controles_del_Tag_y_de_vuelta()
        Dim oCod As New TextBox With {.Tag = "Cliente.CLICOD"}
        Dim oActivo As New CheckBox With {.Tag = "Cliente.ACTIVO"}
        ' Matching the class name ignores case, and ':=A' checks the radio button when ESTADO
        ' equals A.
        Dim oEstado As New RadioButton With {.Tag = "cliente.ESTADO:=A"}
        Dim oCupo As New TextBox With {.Tag = "Cliente.CUPO"}
        ' A Tag naming another class is left untouched.
        Dim oOtro As New TextBox With {.Tag = "Proveedor.CLICOD", .Text = "sin cambio"}
        ' Both are Object, so oCliente.CLICOD and the other member reads below are late bound.
        Dim aControles As Object = New Control() {oCod, oActivo, oEstado, oCupo, oOtro}
        Dim oCliente As Object = New Cliente

        ' True copies the properties into the controls.
        solreNex.UIAdapter.MappedControls(oCliente, True, aControles)
        Assert.Equal("C01", oCod.Text)
        Assert.True(oActivo.Checked)
        Assert.True(oEstado.Checked)
        Assert.Equal("5", oCupo.Text)
        Assert.Equal("sin cambio", oOtro.Text)

        oCod.Text = "C02"
        oActivo.Checked = False
        oCupo.Text = "9"
        ' False copies the controls back: ESTADO stays A because the radio button is still
        ' checked, and CUPO takes the text '9' as 9.
        solreNex.UIAdapter.MappedControls(oCliente, False, aControles)
        Assert.Equal("C02", oCliente.CLICOD)
        Assert.False(oCliente.ACTIVO)
        Assert.Equal("A", oCliente.ESTADO)
        ' Text reaches numeric properties too.
        Assert.Equal(9, oCliente.CUPO)
    End Sub
End Class
