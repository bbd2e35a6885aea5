''' <summary>
''' "Formulas en Comercial": the document formulas of the chosen DAOT report. Those already taken
''' come marked with "#" and are shown checked; Aceptar saves the checked ones as the report's set.
''' </summary>
Public Class Formulas

    Private oArchivoRepNeg As ArchivoRepNeg.ArchivoRep.ArchivoRepNeg

    Public Sub New(ByVal oNeg As ArchivoRepNeg.ArchivoRep.ArchivoRepNeg)
        oArchivoRepNeg = oNeg
        InitializeComponent()
    End Sub

    Private Sub Formulas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer, Formula As String

        Me.Text = "Formulas en Comercial - " & oArchivoRepNeg.gFormato
        oArchivoRepNeg.loadFormulas()
        lstFormulas.Items.Clear()
        For i = 0 To UBound(oArchivoRepNeg.FORMULAS)
            Formula = oArchivoRepNeg.FormulaDef(i)
            If Len(Formula) = 0 Then Exit For
            ' A leading "#" marks a formula already saved for this report.
            If Microsoft.VisualBasic.Left(Formula, 1) = "#" Then
                lstFormulas.Items.Add(Mid(Formula, 2), True)
            Else
                lstFormulas.Items.Add(Formula, False)
            End If
        Next
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim Seleccion(lstFormulas.CheckedItems.Count) As String
        Dim i As Integer

        ' Each entry reads "NOMBRE (+)" or "NOMBRE (-)": the formula name is saved without its sign.
        For i = 0 To lstFormulas.CheckedItems.Count - 1
            Seleccion(i) = Microsoft.VisualBasic.Left(lstFormulas.CheckedItems(i), Len(lstFormulas.CheckedItems(i)) - 4)
        Next
        oArchivoRepNeg.ColumnDefUpdate(Seleccion)
        oArchivoRepNeg.ColumnDefSave()
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub
End Class
