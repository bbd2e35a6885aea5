' Wraps a data-layer object: it stores connection settings, hands them over when the data object
' is created, and forwards report-file work to it. The constructor only keeps the settings, so
' Initialize_AuxArchivoDat must run before any other method, because every other member uses the
' object it creates. GenerarArchivo picks DAOT or ledger CSV generation from the data object's
' format text, and exports only when generation returns true. Column definitions are kept in
' RptCols and formulas in FORMULAS, and ColumnDef and FormulaDef read them back.
Option Strict Off

Public Class ArchivoRepNeg
    Dim gEmpresa As String
    Dim gStrConexion As String
    Dim gTimeOut As Integer
    Dim gAplicacion As String
    Dim gTipoBD As String
    Public ProgramName As String
    Dim oArchivoRepDat As ArchivoRepDat.ArchivoRep.ArchivoRepDat
    ''' <summary>
    ''' Indexed by report, column, formula and field slot. Slot 1 holds the label and slot 2 a
    ''' signed value. ColumnDefLoad replaces the whole array.
    ''' </summary>
    Public RptCols(200, 19, 100, 4)
    Public FORMULAS() As String


    ''' <summary>
    ''' GenerarArchivo tests the data object's gFormato, not this field.
    ''' </summary>
    Public gFormato As String
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal TimeOut As Integer, ByVal StrAplicacion As String, ByVal TipoBD As String)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTimeOut = TimeOut
        gAplicacion = StrAplicacion
        gTipoBD = TipoBD
    End Sub

    ''' <summary>
    ''' Each call builds a new data object and returns that object's own initialization result.
    ''' </summary>
    Function Initialize_AuxArchivoDat() As Boolean
        oArchivoRepDat = New ArchivoRepDat.ArchivoRep.ArchivoRepDat(gEmpresa, gStrConexion, gTimeOut, gAplicacion, gTipoBD)
        Return oArchivoRepDat.Initialize_AuxArchivoDat()
    End Function

    Function ListValue(ByVal fhc_Columns As Integer, Optional ByRef TablasResult As String = "")
        ListValue = oArchivoRepDat.ListValue(fhc_Columns, TablasResult)
    End Function

    Function loadFormulas()
        FORMULAS = oArchivoRepDat.Load_Formulas()
        loadFormulas = FORMULAS
    End Function

    Function Check_Value(ByVal Chk As String, ByVal Value As Boolean) As Boolean
        Return oArchivoRepDat.Check_Value(Chk, Value)
    End Function

    Function SetPath(ByVal Path As String) As Boolean
        ' The path is set as a field on the data object first, because its SetPath takes no
        ' argument.
        oArchivoRepDat.gPath = Path
        Return oArchivoRepDat.SetPath()
    End Function

    Function Control_LostFocus(ByVal control As String, ByVal value As Object)
        Control_LostFocus = oArchivoRepDat.Control_LostFocus(control, value)
    End Function

    Function GenerarArchivo(ByVal strNomArchivo As String, ByVal Monto As Double, ByVal Cantidad As Long) As Boolean
        Dim sResult As Object = False

        ' Any format containing "DAOT" takes this branch, while the ledger branch needs an exact
        ' match. If neither branch matches, the result stays False.
        If InStr(oArchivoRepDat.gFormato, "DAOT") > 0 Then
            sResult = oArchivoRepDat.GenerarArchivoDAOT(Monto, Cantidad)

            If sResult Then
                oArchivoRepDat.GenerarArchivoExpDAOT(strNomArchivo)
            End If
        ElseIf oArchivoRepDat.gFormato = "Libro Mayor Auxiliar" Then
            sResult = oArchivoRepDat.GenerarArchivoCSV()
            If sResult Then
                oArchivoRepDat.GenerarArchivoCSVExp(strNomArchivo)
            End If
        End If

        GenerarArchivo = sResult
    End Function

    Function GuardarUIT(ByVal Cantidad As Long, ByVal Monto As Double) As Boolean
        Dim sResult As Object = ""
        sResult = oArchivoRepDat.SaveValoresUIT(Cantidad, Monto)

        GuardarUIT = sResult
    End Function

    Function ResUIT(ByVal TipoRP As String)
        Dim sResult As Object = ""

        sResult = oArchivoRepDat.ResValUIT(TipoRP)
        ResUIT = sResult
    End Function


    Public Sub ColumnDefUpdate(ByVal pStr() As String)
        oArchivoRepDat.ColumnDefSave(pStr)
    End Sub

    Private Sub Clean_Col(ByVal iRpt As Integer, ByVal iCol As Integer)
        Dim iForm As Integer
        iForm = 0
        ' Clears formula entries from index 0 onward and stops at the first entry with an empty
        ' slot 0 or after 10 entries.
        Do Until (Len(RptCols(iRpt, iCol, iForm, 0)) = 0) Or iForm >= 10
            RptCols(iRpt, iCol, iForm, 0) = ""
            RptCols(iRpt, iCol, iForm, 1) = ""
            RptCols(iRpt, iCol, iForm, 2) = ""
            RptCols(iRpt, iCol, iForm, 3) = ""
            iForm = iForm + 1
        Loop
    End Sub

    Public Sub ColumnDefSave()
        ' Only copies ProgramName to the data object.
        oArchivoRepDat.ProgramName = Me.ProgramName
    End Sub

    Public Sub ColumnDefLoad()
        RptCols = oArchivoRepDat.ColumnDefLoad()
    End Sub

    Public Function ColumnDef(ByVal iRpt As Integer, ByVal iCol As Integer, ByVal iFormula As Integer) As String
        ' Every index is checked against its upper bound, and only iRpt is checked against a lower
        ' bound. Out-of-range calls return Nothing.
        If iFormula > UBound(RptCols, 3) Or iCol > UBound(RptCols, 2) Or iRpt > UBound(RptCols, 1) Or iRpt < 0 Then
            Exit Function
        End If
        If Len(RptCols(iRpt, iCol, iFormula, 1)) > 0 Then
            ' Val turns "3" into " (+)" and "-1" into " (-)". Non-numeric or empty text gives 0,
            ' which shows " (+)".
            If Val(RptCols(iRpt, iCol, iFormula, 2)) >= 0 Then
                ColumnDef = RptCols(iRpt, iCol, iFormula, 1) & " (+)"
            Else
                ColumnDef = RptCols(iRpt, iCol, iFormula, 1) & " (-)"
            End If
        Else
            ColumnDef = ""
        End If
    End Function

    Public Function FormulaDef(ByVal iFormula As Integer) As String
        ' Indexes over 200 return Nothing. Valid indexes depend on the array returned by
        ' Load_Formulas.
        If iFormula > 200 Then Exit Function
        FormulaDef = FORMULAS(iFormula)
    End Function
End Class
