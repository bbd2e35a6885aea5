' Evaluates a document type's configurable formulas and spreads document-level amounts across the
' product lines. Compile translates each formula's expression and validation into XEval code,
' records which formulas each one references, and orders them so every formula runs after the ones
' it reads. CalculateAll (or CalculateDelta for one changed line) fills totals per tax slot from
' the lines, then Calculate evaluates the formulas in that order. XEval resolves variable names
' through GetVarHandle at compile time and reads their values through GetVarValue at run time.
' CalculaProrrateo then gives each line its share of the prorated formulas. Compile must run
' before Calculate, and documento, DBtable and ParamGeneral must be set first.
Option Compare Text
Option Strict Off

Imports welreLix.elvavelBLPOSCore

Public Class DBCAlc

    ''' <summary>
    ''' Type being compiled. GetFormula resolves formula names through it while XEval.Compile raises
    ''' GetVarHandle, so Compile assigns it before compiling anything.
    ''' </summary>
    Public lDBTIpoDocto As ElvavelTipoDocumento
    Public DBFormula As ElvavelDefinicionFormulas
    Public DBtable As elvavelDocumento
    ''' <summary>
    ''' Position (Orden) of the first formula that failed in the last Calculate; 0 when none failed,
    ''' -1 when the type has no compiled order.
    ''' </summary>
    Public SysErrorRow As Long

    ''' <summary>
    ''' Running totals. Index 0 holds the whole document, and indices 1 to 20 hold the tax slots
    ''' named in Impto, each weighted by the line's factor for that slot. Base is in document
    ''' currency and BaseL is in base currency.
    ''' </summary>
    Private Base(20) As Double, BaseL(20) As Double,
       Cantidad(20) As Double, VSubtotal(20) As Double, VImpuesto(20) As Double
    ''' <summary>
    ''' Names of tax slots 1 to 20. A formula such as "Base.name" is matched against them to choose
    ''' the slot. Index 0 is never searched.
    ''' </summary>
    Public Impto(20) As String

    ''' <summary>
    ''' Scratch dependency marks for the formula being compiled. GetFormula sets Vars(orden) = 1 for
    ''' each formula it references, and Compile copies the marks into a row of the dependency
    ''' matrix.
    ''' </summary>
    Private Vars As Object

    ''' <summary>
    ''' Evaluation order produced by Compile. Entry n holds the Orden of the formula to run n-th,
    ''' and index 0 is unused.
    ''' </summary>
    Private vOrden() As Integer


    Public CollVigen As New Collection

    ''' <summary>
    ''' Expression engine. Its GetVarHandle and GetVarValue events call back into this class to
    ''' resolve and read variables.
    ''' </summary>
    Private WithEvents XEval As New elvavelBLPOSCore.XEval
    Public documento As elvavelDocumento
    Public ParamGeneral As ElvavelParamGenerales

    ''' <summary>
    ''' Copied onto every evaluated formula at the start of each step in Calculate.
    ''' </summary>
    Public decMB As Integer, MonedaBase As String

    ''' <summary>
    ''' Copies the names of up to 20 tax slots from the collection, stopping early when it is
    ''' shorter. Slots past the collection's end keep whatever names they held before.
    ''' </summary>
    Public Sub Set_Imptos(ByVal TabImptos As Collection)
        Dim i As Integer
        For i = 1 To 20
            If TabImptos.Count() < i Then Exit For
            Impto(i) = TabImptos(i).nombre
        Next
    End Sub

    ''' <summary>
    ''' Needs an array with indices 1 to 20 present. Index 0 of the argument is ignored.
    ''' </summary>
    Public Sub Set_Imptos2(ByVal TabImptos() As String)
        Dim i As Integer
        For i = 1 To 20
            Impto(i) = TabImptos(i)
        Next
    End Sub
    ''' <summary>
    ''' Subtotal plus each formula's value times its factor. Formulas with factor 0 add nothing. For
    ''' example, a subtotal of 100, a value of 19 with factor 1 and a value of 5 with factor -1 give
    ''' 114.
    ''' </summary>
    Public ReadOnly Property total() As Double
        Get
            Dim i As ElvavelDefinicionFormulas, k As Double
            k = VSubtotal(0)
            ' Reads documento.Formulas, not DBTipoDocto.Formulas, so these must be the values that
            ' Calculate filled.
            For Each i In documento.Formulas
                With i
                    If .Factor <> 0 Then
                        k = k + .Value * .Factor
                    End If
                End With
            Next
            Return Math.Round(k, 8)
        End Get
    End Property

    Public ReadOnly Property Subtotal() As Double
        Get
            Return Math.Round(VSubtotal(0), 8)
        End Get
    End Property

    Public ReadOnly Property Neto() As Double
        Get
            Return Math.Round(Base(0), 8)
        End Get
    End Property


    Public ReadOnly Property NetoL() As Double
        Get
            Return Math.Round(BaseL(0), 8)
        End Get
    End Property


    ''' <summary>
    ''' Zeroes all totals and also clears every formula value. ClearBase zeroes the totals only.
    ''' </summary>
    Public Sub Clear()
        Dim i As ElvavelDefinicionFormulas
        Base = Nothing
        BaseL = Nothing
        VSubtotal = Nothing
        VImpuesto = Nothing
        Cantidad = Nothing
        ReDim Base(20)
        ReDim BaseL(20)
        ReDim VSubtotal(20)
        ReDim VImpuesto(20)
        ReDim Cantidad(20)
        ' ClearValue(False) is called on each formula of the current document.
        For Each i In documento.Formulas
            i.ClearValue(False)
        Next

    End Sub

    ''' <summary>
    ''' Resets the totals but leaves the formula values as they are, for a recalculation that keeps
    ''' prior results.
    ''' </summary>
    Public Sub ClearBase()
        Base = Nothing
        VSubtotal = Nothing
        VImpuesto = Nothing
        Cantidad = Nothing
        ReDim Base(20)
        ReDim BaseL(20)
        ReDim VSubtotal(20)
        ReDim VImpuesto(20)
        ReDim Cantidad(20)
    End Sub

    'Hay que calcular la base antes de calcular
    Public Function CalculateAll() As Boolean
        ' Each recalculation starts from fresh zeroed arrays, because the loop below only ever
        ' adds.
        Base = Nothing
        BaseL = Nothing
        VSubtotal = Nothing
        VImpuesto = Nothing
        Cantidad = Nothing
        ReDim Base(20)
        ReDim BaseL(20)
        ReDim VSubtotal(20)
        ReDim VImpuesto(20)
        ReDim Cantidad(20)
        Dim docD As elvavelDocumentoD, i As Integer
        For Each docD In documento.Productos
            With docD
                ' Lines with an empty product code are skipped, so blank rows add nothing to any
                ' total.
                If .producto <> "" Then
                    Base(0) = Base(0) + .NetoIngreso
                    ' Stores the line's base-currency net, rounded to the base currency's
                    ' decimals. For example, 10.555 at a parity of 2 with 2 decimals becomes
                    ' 21.11. BaseL sums these rounded values, not a converted total.
                    .Neto = Math.Round(.NetoIngreso * documento.Paridad, ParamGeneral.DecimalesMonedaBase)
                    BaseL(0) = BaseL(0) + .Neto
                    VSubtotal(0) = VSubtotal(0) + .SubTotalIngreso
                    VImpuesto(0) = VImpuesto(0) + .VImpuesto(0)
                    Cantidad(0) = Cantidad(0) + .Cantidad
                    ' Each slot receives the line's amounts scaled by that slot's factor. A factor
                    ' of 0 leaves the line out of the slot, while tax values are added unscaled.
                    For i = 1 To 20
                        Base(i) = Base(i) + .NetoIngreso * .Factor(i)
                        BaseL(i) = BaseL(i) + .Neto * .Factor(i)
                        VSubtotal(i) = VSubtotal(i) + .SubTotalIngreso * .Factor(i)
                        VImpuesto(i) = VImpuesto(i) + .VImpuesto(i)
                        Cantidad(i) = Cantidad(i) + .Cantidad * .Factor(i)
                    Next
                End If
            End With
        Next
        ' Prorating runs only when every formula evaluated and validated. On failure the line
        ' shares from the previous run stay.
        If Calculate() = True Then
            CalculateAll = True
            Call CalculaProrrateo()
        Else : CalculateAll = False
        End If
    End Function

    ''' <summary>
    ''' Runs the compiled formulas in Calculate_List order, so each formula reads values already
    ''' computed this pass. The counter k limits the message boxes: after an expression error (k =
    ''' 2) no further messages appear. After a validation failure (k = 1) only an expression error
    ''' can still be shown. Every failure is still recorded in the result and in SysErrorRow.
    ''' </summary>
    Public Function Calculate() As Boolean
        Dim i As Integer, j As Long, k As Integer, m As Integer
        Dim mValue As Object

        Dim DBTipoDocto As ElvavelTipoDocumento
        DBTipoDocto = documento.CurTipoDocto
        ' A type that was never compiled has no order. The function then returns False with
        ' SysErrorRow = -1.
        If DBTipoDocto.Calculate_List Is Nothing Then
            SysErrorRow = -1
        Else

            SysErrorRow = 0
            Calculate = True
            ' The loop starts at 1 because index 0 of the order array is unused.
            m = UBound(DBTipoDocto.Calculate_List)
            For i = 1 To m
                ' Formulas are fetched from the type by Orden. Their values are read back through
                ' GetValorFormula from DBtable.Formulas, so both collections must hold the same
                ' formulas in the same positions.
                DBFormula = DBTipoDocto.Formulas(DBTipoDocto.Calculate_List(i))
                DBFormula.Moneda = DBtable.Moneda
                DBFormula.MonedaBase = MonedaBase
                DBFormula.decMB = decMB
                If Len(DBFormula.Expresion) > 0 Then

                    ' Evaluation raises GetVarValue for every variable handle compiled into the
                    ' expression. A return of 0 means success.
                    j = XEval.Execute(DBFormula.Compile_Expresion, mValue)
                    If j = 0 Then
                        DBFormula.Value = mValue
                        DBFormula.MontoIngreso = mValue
                    Else
                        ' Only the first failing formula is kept in SysErrorRow, and later
                        ' failures leave it unchanged.
                        If k < 2 Then
                            MsgBox("Error al calcular expresión " & DBFormula.Expresion & vbCrLf & XEval.ErrText & " en posición " & XEval.ErrPos, MsgBoxStyle.Exclamation)
                            k = 2
                        End If
                        Calculate = False
                        If SysErrorRow = 0 Then SysErrorRow = DBTipoDocto.Calculate_List(i)
                    End If
                End If
                ' The validation runs after the expression, so it can test the value the formula
                ' just got.
                If Len(DBFormula.Validacion) > 0 Then
                    j = XEval.Execute(DBFormula.Compile_Validacion, mValue)
                    If j = 0 Then
                        ' A validation that evaluates to False fails the calculation but does not
                        ' stop the loop, so the remaining formulas are still computed.
                        If Not mValue Then
                            If k < 1 Then
                                MsgBox("Error de validación " & DBFormula.ValidacionMsg, MsgBoxStyle.Exclamation)
                                k = 1
                            End If
                            Calculate = False
                            If SysErrorRow = 0 Then SysErrorRow = DBTipoDocto.Calculate_List(i)
                        End If
                    Else
                        If k < 2 Then
                            MsgBox("Error al calcular validación " & DBFormula.Validacion & vbCrLf & XEval.ErrText & " en posición " & XEval.ErrPos, MsgBoxStyle.Exclamation)
                            k = 2
                        End If
                        Calculate = False
                        If SysErrorRow = 0 Then SysErrorRow = DBTipoDocto.Calculate_List(i)
                    End If
                End If
            Next
            DBTipoDocto = Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds one line's change to the running totals instead of summing every line again, then
    ''' re-evaluates the formulas. Factor and dVImpuesto must be indexable up to 20, and dVImpuesto
    ''' from 0. Adding a line with net 50 and Factor(3) = 1 raises Base(0) and Base(3) by 50.
    ''' </summary>
    Public Function CalculateDelta(ByVal dSubTotal As Double, ByVal dNeto As Double, ByVal dNetoLocal As Double, ByVal dCantidad As Double, ByVal Factor As Object, ByVal dVImpuesto As Object) As Boolean
        Dim i As Integer
        Base(0) = Base(0) + dNeto
        BaseL(0) = BaseL(0) + dNetoLocal
        VSubtotal(0) = VSubtotal(0) + dSubTotal
        Cantidad(0) = Cantidad(0) + dCantidad
        VImpuesto(0) = VImpuesto(0) + dVImpuesto(0)
        For i = 1 To 20
            Base(i) = Base(i) + dNeto * Factor(i)
            BaseL(i) = BaseL(i) + dNetoLocal * Factor(i)
            VSubtotal(i) = VSubtotal(i) + dSubTotal * Factor(i)
            Cantidad(i) = Cantidad(i) + dCantidad * Factor(i)
            VImpuesto(i) = VImpuesto(i) + dVImpuesto(i)
        Next
        ' Unlike CalculateAll, this path does not prorate, so line shares are left as they were.
        CalculateDelta = Calculate()
    End Function


    ''' <summary>
    ''' Compiles every formula of the type and builds its dependency order. Each formula's Orden
    ''' must lie in 1..Count, because it is used as a row of the dependency matrix and of Vars. On a
    ''' compile error the function stops at the first bad formula. On a circular reference it
    ''' returns False and does not store a new order.
    ''' </summary>
    Public Function Compile(ByVal DBTipoDocto As ElvavelTipoDocumento) As Boolean
        Dim vSrc As Object
        Dim DBFormula As ElvavelDefinicionFormulas
        Dim i As Long, j As Integer, k As Integer, m As Integer, n As Integer, l As Integer, lSuccess As Boolean
        Dim vMatrix(,) As Integer
        Dim lMsg As String
        Compile = True
        ' GetVarHandle reads this field during each XEval.Compile below, so it must be set before
        ' the loop.
        lDBTIpoDocto = DBTipoDocto
        m = DBTipoDocto.Formulas.Count
        ReDim vOrden(m)
        ReDim vMatrix(m, m)

        'Calcula matriz de conexiones
        For Each DBFormula In DBTipoDocto.Formulas
            ' Fresh marks for each formula, so a row records only that formula's own references.
            ReDim Vars(m)

            If Len(DBFormula.Expresion) > 0 Then
                i = XEval.Compile(DBFormula.Expresion, vSrc)
                If i <> 0 Then
                    Compile = False
                    MsgBox("Fórmula inválida; " & XEval.ErrText & " en posición " & XEval.ErrPos & vbCrLf & vbCrLf & DBFormula.Expresion, MsgBoxStyle.Critical)
                    Exit Function
                Else
                    DBFormula.Compile_Expresion = vSrc
                End If
            End If

            If Len(DBFormula.Validacion) > 0 Then
                i = XEval.Compile(DBFormula.Validacion, vSrc)
                If i <> 0 Then
                    Compile = False
                    MsgBox("Fórmula de validación inválida; " & XEval.ErrText & " en posición " & XEval.ErrPos & vbCrLf & vbCrLf & DBFormula.Validacion, MsgBoxStyle.Critical)
                    Exit Function
                Else
                    DBFormula.Compile_Validacion = vSrc
                End If
            End If

            ' Row Orden receives the references of this formula. Column 0 stays free, because the
            ' ordering step uses it for the assigned position.
            For k = 1 To m
                vMatrix(DBFormula.Orden, k) = Vars(k)
            Next
        Next

        'Ordenamiento cíclico
        j = 0
        ' Ordering passes run repeatedly, and each pass places every unplaced formula whose
        ' referenced formulas are all placed already. For example, if F1 reads F2 and F2 reads
        ' nothing, the first pass places F2 at position 1 and the second pass places F1 at
        ' position 2. A pass that places nothing ends the loop early.
        Do
            lSuccess = False
            For k = 1 To m
                ' Column 0 is 0 while the formula is unplaced, and afterwards it holds its
                ' position in the order.
                If vMatrix(k, 0) = 0 Then
                    l = True
                    For n = 1 To m
                        ' A reference to itself (k = n) is ignored, so a formula that reads its
                        ' own name does not block itself.
                        If vMatrix(k, n) <> 0 And k <> n And vMatrix(n, 0) = 0 Then
                            l = False
                            Exit For
                        End If
                    Next
                    If l = True Then
                        j = j + 1
                        vMatrix(k, 0) = j
                        vOrden(j) = k
                        lSuccess = True
                    End If
                End If
            Next
        Loop Until j = m Or lSuccess = False
        ' Fewer placed formulas than exist means some depend on each other in a cycle. Each
        ' formula still unplaced is listed by name, and Mid$ drops the leading comma.
        If j < m Then
            Compile = False
            lMsg = ""
            For n = 1 To m
                If vMatrix(n, 0) = 0 Then
                    lMsg = lMsg & "," & DBTipoDocto.Formulas(n).Nombre
                End If
            Next
            MsgBox("Existen referencias circulares en las fórmulas : " & vbCrLf & Mid$(lMsg, 2), MsgBoxStyle.Critical)
        Else
            ' Only a complete order is stored, and Calculate follows it.
            DBTipoDocto.Calculate_List = vOrden
            lDBTIpoDocto = Nothing
            For Each DBFormula In DBTipoDocto.Formulas
                If DBFormula.Prorrateo Then
                    Exit For
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' Maps a tax-slot name to its index 1..20 and returns True on a match. Under Option Compare
    ''' Text the match ignores case. An unknown name leaves i unchanged and returns False.
    ''' </summary>
    Private Function GetIndice(ByVal s As String, ByRef i As Integer) As Boolean
        Dim j As Integer
        For j = 1 To 20
            If s = Impto(j) Then
                i = j
                GetIndice = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Resolves a formula name for the compiler. As a side effect it marks the dependency in Vars,
    ''' which is how Compile learns which formulas reference which.
    ''' </summary>
    Private Function GetFormula(ByVal s As String, ByRef i As Integer) As Boolean
        Dim DBFormula As ElvavelDefinicionFormulas

        i = 0
        ' A name that is not in the collection leaves DBFormula as Nothing instead of raising, and
        ' the function then returns False.
        On Error Resume Next
        DBFormula = lDBTIpoDocto.Formulas(s)
        If DBFormula Is Nothing Then
            GetFormula = False
        Else
            i = DBFormula.Orden
            Vars(i) = 1

            GetFormula = True
        End If
    End Function

    ''' <summary>
    ''' Reads the current value of the formula in position Indice for handle letter "F", or its
    ''' percentage for "P", from the document's formulas.
    ''' </summary>
    Private Function GetValorFormula(ByVal Tipo As String, ByVal Indice As Integer) As Object
        Dim DBFormula As ElvavelDefinicionFormulas

        DBFormula = DBtable.Formulas(Indice)
        If Tipo = "F" Then GetValorFormula = DBFormula.Value Else GetValorFormula = DBFormula.Porcentaje
    End Function



    ''' <summary>
    ''' A non-empty message from the engine is turned into a nonzero error code. Otherwise erc is
    ''' left as received.
    ''' </summary>
    Private Sub XEval_CustomEval(ByVal FHandle As VariantType, ByVal Param As Object, ByRef Value As VariantType, ByRef Classe As welreLix.elvavelBLPOSCore.XEval.xeClass_Type, ByRef erc As Long, ByRef Msg As String) Handles XEval.CustomEval

        If Len(Msg) > 0 Then erc = &H7224

    End Sub

    ''' <summary>
    ''' Turns a variable name into a short handle: one letter for the source and three digits for
    ''' the index, such as "B002" for "Base.T2" when Impto(2) is "T2". The prefix alone, such as
    ''' "Base", gives index 000, the document total. Names are tried in a fixed order: totals first,
    ''' then "PORC." percentages, the parity, formula names, entries of the tax-validity collection
    ''' and finally the DrCondPago and DrCtacte names. An unresolved name returns erc = -1, and
    ''' every resolved name is numeric.
    ''' </summary>
    Private Sub XEval_GetVarHandle(ByVal IdVar As String, ByRef Handle As Object, ByRef Clase As welreLix.elvavelBLPOSCore.XEval.xeClass_Type, ByRef erc As Long) Handles XEval.GetVarHandle
        Dim i As Integer, j As Integer, VarVig As New elvavelVigenciaImpuestos, p1 As String

        ' Without a dot, j points just past the end, so p1 is the whole name and the "no suffix"
        ' branches below apply.
        j = InStr(IdVar, ".")
        If j = 0 Then j = Len(IdVar) + 1
        p1 = Left(IdVar, j - 1)

        If p1 = "Base" Then
            If j > Len(IdVar) Then
                Handle = "B000"
            Else
                ' An unknown slot name leaves Handle empty, and the name then fails with erc = -1.
                If GetIndice(Mid$(IdVar, j + 1), i) = True Then
                    Handle = "B" & Format(i, "000")
                End If
            End If
        ElseIf p1 = "BaseL" Then
            If j > Len(IdVar) Then
                Handle = "L000"
            Else
                If GetIndice(Mid$(IdVar, j + 1), i) = True Then
                    Handle = "L" & Format(i, "000")
                End If
            End If
        ElseIf p1 = "SubTotal" Then
            If j > Len(IdVar) Then
                Handle = "S000"
            Else
                If GetIndice(Mid$(IdVar, j + 1), i) = True Then
                    Handle = "S" & Format(i, "000")
                End If

            End If
        ElseIf p1 = "Cantidad" Then
            If j > Len(IdVar) Then
                Handle = "C000"
            Else
                If GetIndice(Mid$(IdVar, j + 1), i) = True Then
                    Handle = "C" & Format(i, "000")
                End If

            End If
        ElseIf p1 = "Impuesto" Then
            If j > Len(IdVar) Then
                Handle = "I000"
            Else
                If GetIndice(Mid$(IdVar, j + 1), i) = True Then
                    Handle = "I" & Format(i, "000")
                End If
                ' Any reference to a tax slot flags the type, so other code can tell that its
                ' formulas depend on tax amounts.
                If Len(Handle) > 0 Then lDBTIpoDocto.ImptosCalculate = True
            End If
        Else
            ' Left(IdVar, j) includes the dot, so only names that start with "PORC." select a
            ' formula's percentage.
            If Left(IdVar, j) = "PORC." Then
                If GetFormula(Mid(IdVar, j + 1), i) = True Then
                    Handle = "P" & Format(i, "000")
                End If
            ElseIf IdVar = "Docto.Paridad" Then
                Handle = "D001"
            Else
                If GetFormula(IdVar, i) = True Then
                    Handle = "F" & Format(i, "000")
                End If
            End If

            ' The counter i gives the 1-based position in CollVigencia, which GetVarValue passes
            ' to Item(i). If several entries share the formula name, the last one wins. The
            ' counter starts from the 0 that GetFormula set.
            If Len(Handle) = 0 Then
                For Each VarVig In ParamGeneral.CollVigencia
                    i = i + 1
                    If VarVig.Formula = IdVar Then
                        Handle = "V" & Format(i, "000")
                    End If
                Next
            End If

            ' For these names only the letter matters, because GetVarValue does not read the
            ' numeric part for T, E, J, G or H.
            If Len(Handle) = 0 Then
                If IdVar = "DrCondPago" Then
                    Handle = "T" & Format(i, "000")
                End If
                If IdVar = "DrCtacte1" Then
                    Handle = "E" & Format(i, "000")
                End If
                If IdVar = "DrCtacte2" Then
                    Handle = "J" & Format(i, "000")
                End If
                If IdVar = "DrCtacte3" Then
                    Handle = "G" & Format(i, "000")
                End If
                If IdVar = "DrCtacte4" Then
                    Handle = "H" & Format(i, "000")
                End If
            End If
        End If

        If Len(Handle) = 0 Then
            erc = -1
        Else
            erc = 0
            Clase = elvavelBLPOSCore.XEval.xeClass_Type.xeClass_Numeric
        End If

    End Sub

    ''' <summary>
    ''' Splits the handle into its letter and its numeric index, then returns the live value.
    ''' Because totals and formula values are read at evaluation time, Calculate sees whatever
    ''' CalculateAll or CalculateDelta last accumulated. A letter or parity index it does not know
    ''' returns erc = -1.
    ''' </summary>
    Private Sub XEval_GetVarValue(ByVal Handle As Object, ByRef Classe As welreLix.elvavelBLPOSCore.XEval.xeClass_Type, ByRef Value As Object, ByRef erc As Long) Handles XEval.GetVarValue
        Dim i As Integer, d As DateTime, P As String
        Dim VarVig As New elvavelVigenciaImpuestos

        'Diccionario de letras: Variables
        'B: Base
        'L: BaseL
        'S: SubTotal
        'I: Impuesto
        'C: Cantidad
        'F: Formula
        'P: Porcentaje
        'D: Docto -- Campos del Docto, Ej: Paridad
        'V: Vigencia
        erc = 0
        P = Left(Handle, 1)
        ' Val of the three digits gives the array index, so "B002" reads Base(2).
        i = Val(Mid$(Handle, 2))
        Select Case P
            Case "B" : Value = Base(i)
            Case "L" : Value = BaseL(i)
            Case "S" : Value = VSubtotal(i)
            Case "I" : Value = VImpuesto(i)
            Case "C" : Value = Cantidad(i)
            Case "P", "F" : Value = GetValorFormula(P, i)
            Case "D"
                If i = 1 Then
                    Value = documento.Paridad
                Else : erc = -1
                End If
            Case "V"
                d = DBtable.Fecha
                P = DBtable.PeriodoLibro
                ' The index is the 1-based position that GetVarHandle counted when the formula was
                ' compiled. The collection must keep that order between compiling and evaluating.
                VarVig = ParamGeneral.CollVigencia.Item(i)
                If Not VarVig Is Nothing Then
                    ' In date mode each entry whose start date is on or before the document date
                    ' overwrites Value, so with dates in ascending order the latest applicable
                    ' percentage wins. With no match the value is 0.
                    If VarVig.Fecha = True Then
                        Value = 0
                        For i = 0 To UBound(VarVig.VarsvigP) - 1
                            If d >= CDate(VarVig.VarsvigF(i)) Then
                                Value = VarVig.VarsvigP(i)
                            End If
                        Next
                    Else
                        ' In period mode the document's book period must equal the string form of
                        ' an entry's key. The last matching entry wins, and with no match the
                        ' value is 0.
                        Value = 0
                        For i = 0 To UBound(VarVig.VarsvigP) - 1
                            If P = Str(VarVig.VarsvigF(i)) Then
                                Value = VarVig.VarsvigP(i)
                            End If
                        Next
                    End If
                End If

            Case "T" : Value = DBtable.DrCondPago
            Case "E" : Value = documento.PorcDr1
            Case "J" : Value = documento.PorcDr2
            Case "G" : Value = documento.PorcDr3
            Case "H" : Value = documento.PorcDr4
            Case Else
                erc = -1
        End Select
    End Sub

    ''' <summary>
    ''' Spreads the amounts of prorated formulas over the product lines. Prorrateo 0 means not
    ''' prorated and -1 maps to slot 0. Values 1..99 are slot numbers, and 100 and above are tax
    ''' slots offset by 100. The slot must stay within 0..20. A formula with a factor contributes
    ''' its absolute value times the factor, otherwise its raw value. Each line gets NetoIngreso /
    ''' Base(slot) times the slot's amount, or its quantity share under "CANTIDAD". For example, a
    ''' line with net 250 out of Base(0) = 1000 receives 10 of a slot-0 amount of 40.
    ''' </summary>
    Public Sub CalculaProrrateo()
        Dim i As elvavelDocumentoD, dMonto As Double, j As Integer, a As Integer, documentoF As ElvavelDefinicionFormulas
        Dim dDistribPro(20) As Double, dDistribImp(20) As Double
        For Each documentoF In documento.Formulas
            j = documentoF.Prorrateo
            Select Case j
                Case 0
                Case Is < 100
                    If j = -1 Then j = 0
                    If documentoF.Factor <> 0 Then
                        dDistribPro(j) = dDistribPro(j) + Math.Abs(documentoF.Value) * documentoF.Factor
                    Else : dDistribPro(j) = dDistribPro(j) + documentoF.Value
                    End If
                Case Else : dDistribImp(j - 100) = dDistribImp(j - 100) + documentoF.Value * documentoF.Factor
            End Select
        Next
        ' A concept beginning with "ANALISIS" carries a position in its last two characters, which
        ' is passed to the per-group routine. Any other concept passes 0.
        If Left(documento.CurTipoDocto.ProrrateoConcepto, 8) = "ANALISIS" Then
            a = CInt(Val(Right(documento.CurTipoDocto.ProrrateoConcepto, 2)))
        Else : a = 0
        End If
        ' Per-group shares are set before the total share below.
        Call Me.CalculaProrrateo_DRGlobalN(a)
        For Each i In documento.Productos
            dMonto = 0
            ' Slot 0 always applies. Other slots apply only where the product's own factor for
            ' that slot is nonzero, so lines outside a tax slot receive none of its amount.
            For j = 0 To 20
                If j = 0 Or i.DefProd.Prod_Factor(j) <> 0 Then
                    Select Case Left(documento.CurTipoDocto.ProrrateoConcepto, 8)
                        Case "MONTO"
                            ' The guard avoids dividing by an empty slot, and a slot with no base
                            ' distributes nothing.
                            If Base(j) <> 0 Then
                                dMonto = dMonto + i.NetoIngreso() / Base(j) * dDistribPro(j)
                            End If
                        Case "CANTIDAD"
                            If Cantidad(j) <> 0 Then
                                dMonto = dMonto + i.CantidadIngreso() / Cantidad(j) * dDistribPro(j)
                            End If
                        ' Under "ANALISIS" this loop adds nothing, so each line's DRGlobalIngreso
                        ' is set to 0.
                        Case "ANALISIS"
                        Case Else
                            If Base(j) <> 0 Then
                                dMonto = dMonto + i.NetoIngreso() / Base(j) * dDistribPro(j)
                            End If
                    End Select
                End If
            Next
            With i
                ' The share is rounded to the document currency's decimals before the line
                ' recomputes its values. The rounded shares may not add up exactly to the original
                ' amount.
                .DRGlobalIngreso = Math.Round(dMonto, ParamGeneral.DecimalesMoneda)
                Call .Update_Valores()
            End With
        Next
    End Sub
    ''' <summary>
    ''' Like CalculaProrrateo, but it keeps up to five distribution groups apart, chosen by each
    ''' formula's Distrib (1..5), and writes each group's share into DRGlobal1 through DRGlobal5.
    ''' Non-tax amounts are shared by net or by quantity. A group's tax amount goes only to the tax
    ''' slot recorded for that group, in proportion to each line's tax.
    ''' </summary>
    Private Sub CalculaProrrateo_DRGlobalN(ByVal posAnalisis As Integer)
        Dim i As elvavelDocumentoD, dCantidad(5) As Double, j(20) As Double, e(20) As Double
        Dim dMonto1 As Double, dMonto2 As Double, dMonto3 As Double, dMonto4 As Double, dMonto5 As Double
        Dim documentoF As ElvavelDefinicionFormulas
        Dim a As Integer, a0 As Integer
        Dim dDistribPro(5, 3) As Double, dDistribImp(5, 1) As Double, dDistribImpM(5, 3) As Double
        Dim b As Boolean

        ' This loop reads the formulas of DBtable's current type, while CalculaProrrateo reads
        ' documento.Formulas. Both must refer to the same document.
        For Each documentoF In DBtable.CurTipoDocto.Formulas
            a = documentoF.Prorrateo
            Select Case a
                Case 0
                Case Is < 100
                    If a = -1 Then a = 0
                    If documentoF.Factor <> 0 Then
                        j(a) = j(a) + Math.Abs(documentoF.Value) * documentoF.Factor

                        ' The group total is kept in the document currency. Columns 2 and 3 hold
                        ' the same amount converted to the base currency and to the second
                        ' currency, each rounded to that currency's decimals.
                        dCantidad(documentoF.Distrib) = dCantidad(documentoF.Distrib) + Math.Abs(documentoF.Value) * documentoF.Factor
                        dDistribPro(documentoF.Distrib, 1) = dDistribPro(documentoF.Distrib, 1) + Math.Abs(documentoF.Value) * documentoF.Factor
                        dDistribPro(documentoF.Distrib, 2) = dDistribPro(documentoF.Distrib, 2) + Math.Round(Math.Abs(documentoF.Value) * documentoF.Factor * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase)
                        ' A conversion to the second currency happens only when the document is in
                        ' another currency and a positive rate is known. Otherwise column 3 is
                        ' column 1 rounded.
                        If Not ParamGeneral.Bimoneda = DBtable.Moneda And DBtable.ParidadBimoneda > 0 Then
                            dDistribPro(documentoF.Distrib, 3) = dDistribPro(documentoF.Distrib, 3) + Math.Round(Math.Round(Math.Abs(documentoF.Value) * documentoF.Factor * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase) / DBtable.ParidadBimoneda, ParamGeneral.DecimalesBim)
                        Else
                            dDistribPro(documentoF.Distrib, 3) = Math.Round(dDistribPro(documentoF.Distrib, 1), ParamGeneral.DecimalesBim)
                        End If
                        dDistribImpM(documentoF.Distrib, 1) = 0
                    Else
                        j(a) = j(a) + documentoF.Value

                        dCantidad(documentoF.Distrib) = dCantidad(documentoF.Distrib) + documentoF.Value
                        dDistribPro(documentoF.Distrib, 1) = dDistribPro(documentoF.Distrib, 1) + documentoF.Value
                        dDistribPro(documentoF.Distrib, 2) = dDistribPro(documentoF.Distrib, 2) + Math.Round(documentoF.Value * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase)
                        If Not ParamGeneral.Bimoneda = DBtable.Moneda And DBtable.ParidadBimoneda > 0 Then
                            dDistribPro(documentoF.Distrib, 3) = dDistribPro(documentoF.Distrib, 3) + Math.Round(Math.Round(documentoF.Value * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase) / DBtable.ParidadBimoneda, ParamGeneral.DecimalesBim)
                        Else
                            dDistribPro(documentoF.Distrib, 3) = Math.Round(dDistribPro(documentoF.Distrib, 1), ParamGeneral.DecimalesBim)
                        End If
                        dDistribImpM(documentoF.Distrib, 1) = 0
                    End If
                ' Tax-slot formulas add to the group's tax total. Column 1 keeps the slot of the
                ' last such formula in the group, and only that slot receives the group's tax
                ' below.
                Case Else
                    e(a - 100) = e(a - 100) + documentoF.Value * documentoF.Factor
                    dDistribImp(documentoF.Distrib, 0) = dDistribImp(documentoF.Distrib, 0) + documentoF.Value * documentoF.Factor
                    dDistribImp(documentoF.Distrib, 1) = documentoF.Prorrateo - 100
                    dDistribImpM(documentoF.Distrib, 1) = dDistribImpM(documentoF.Distrib, 1) + documentoF.Value * documentoF.Factor
                    dDistribImpM(documentoF.Distrib, 2) = dDistribImpM(documentoF.Distrib, 2) + Math.Round(documentoF.Value * documentoF.Factor * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase)
                    If Not ParamGeneral.Bimoneda = DBtable.Moneda And DBtable.ParidadBimoneda > 0 Then
                        dDistribImpM(documentoF.Distrib, 3) = dDistribImpM(documentoF.Distrib, 3) + Math.Round(Math.Round(documentoF.Value * documentoF.Factor * DBtable.Paridad, ParamGeneral.DecimalesMonedaBase) / DBtable.ParidadBimoneda, ParamGeneral.DecimalesBim)
                    Else
                        dDistribImpM(documentoF.Distrib, 3) = dDistribImpM(documentoF.Distrib, 3) + dDistribImpM(documentoF.Distrib, 3) + Math.Round(dDistribImpM(documentoF.Distrib, 1), ParamGeneral.DecimalesBim)
                    End If

                    dDistribPro(documentoF.Distrib, 1) = 0
            End Select
        Next
        ' Five separate running shares, one per group, are reset for each line.
        For Each i In documento.Productos
            dMonto1 = 0
            dMonto2 = 0
            dMonto3 = 0
            dMonto4 = 0
            dMonto5 = 0
            ' Slot 0 always applies, and other slots only where the product has a nonzero factor.
            For a = 0 To 20
                If a = 0 Or i.DefProd.Prod_Factor(a) <> 0 Then

                    ' The five cases repeat the same calculation, each writing its own group's
                    ' running share.
                    For a0 = 1 To 5
                        Select Case a0
                            Case 1
                                Select Case Left(DBtable.CurTipoDocto.ProrrateoConcepto, 8)
                                    Case "MONTO"
                                        ' The group's total is shared by net only for slots that
                                        ' have both a base and some prorated amount (j(a)
                                        ' nonzero), so empty slots never divide by zero.
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto1 = dMonto1 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                    Case "CANTIDAD"
                                        If Cantidad(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto1 = dMonto1 + i.CantidadIngreso() / Cantidad(a) * dCantidad(a0)
                                        End If
                                    Case "ANALISIS"
                                    Case Else
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto1 = dMonto1 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                End Select

                                ' The group's tax total goes to a line by its own tax in that slot
                                ' divided by the slot's total tax, and only for the slot recorded
                                ' for the group.
                                If VImpuesto(a) = 0 Or e(a) = 0 Or dDistribImp(a0, 1) <> a Then
                                Else : dMonto1 = dMonto1 + (i.VImpuesto(a) / VImpuesto(a)) * dDistribImp(a0, 0)
                                End If

                            Case 2
                                Select Case Left(DBtable.CurTipoDocto.ProrrateoConcepto, 8)
                                    Case "MONTO"
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto2 = dMonto2 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                    Case "CANTIDAD"
                                        If Cantidad(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto2 = dMonto2 + i.CantidadIngreso() / Cantidad(a) * dCantidad(a0)
                                        End If
                                    Case "ANALISIS"
                                    Case Else
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto2 = dMonto2 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                End Select

                                If VImpuesto(a) = 0 Or e(a) = 0 Or dDistribImp(a0, 1) <> a Then
                                Else : dMonto2 = dMonto2 + (i.VImpuesto(a) / VImpuesto(a)) * dDistribImp(a0, 0)
                                End If
                            Case 3
                                Select Case Left(DBtable.CurTipoDocto.ProrrateoConcepto, 8)
                                    Case "MONTO"
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto3 = dMonto3 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                    Case "CANTIDAD"
                                        If Cantidad(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto3 = dMonto3 + i.CantidadIngreso() / Cantidad(a) * dCantidad(a0)
                                        End If
                                    Case "ANALISIS"
                                    Case Else
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto3 = dMonto3 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                End Select

                                If VImpuesto(a) = 0 Or e(a) = 0 Or dDistribImp(a0, 1) <> a Then
                                Else : dMonto3 = dMonto3 + (i.VImpuesto(a) / VImpuesto(a)) * dDistribImp(a0, 0)
                                End If

                            Case 4
                                Select Case Left(DBtable.CurTipoDocto.ProrrateoConcepto, 8)
                                    Case "MONTO"
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto4 = dMonto4 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                    Case "CANTIDAD"
                                        If Cantidad(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto4 = dMonto4 + i.CantidadIngreso() / Cantidad(a) * dCantidad(a0)
                                        End If
                                    Case "ANALISIS"
                                    Case Else
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto4 = dMonto4 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                End Select

                                If VImpuesto(a) = 0 Or e(a) = 0 Or dDistribImp(a0, 1) <> a Then
                                Else : dMonto4 = dMonto4 + (i.VImpuesto(a) / VImpuesto(a)) * dDistribImp(a0, 0)
                                End If
                            Case 5
                                Select Case Left(DBtable.CurTipoDocto.ProrrateoConcepto, 8)
                                    Case "MONTO"
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto5 = dMonto5 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                    Case "CANTIDAD"
                                        If Cantidad(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto5 = dMonto5 + i.CantidadIngreso() / Cantidad(a) * dCantidad(a0)
                                        End If
                                    Case "ANALISIS"
                                    Case Else
                                        If Base(a) = 0 Or j(a) = 0 Then
                                        Else : dMonto5 = dMonto5 + i.NetoIngreso() / Base(a) * dCantidad(a0)
                                        End If
                                End Select

                                If VImpuesto(a) = 0 Or e(a) = 0 Or dDistribImp(a0, 1) <> a Then
                                Else : dMonto5 = dMonto5 + (i.VImpuesto(a) / VImpuesto(a)) * dDistribImp(a0, 0)
                                End If
                        End Select
                    Next
                End If
            Next
            b = DBtable.DetailsCount() = i.Linea
            ' Each group share is rounded to the document currency's decimals separately.
            i.DRGlobal1Ingreso = Math.Round(dMonto1, ParamGeneral.DecimalesMoneda)
            i.DRGlobal2Ingreso = Math.Round(dMonto2, ParamGeneral.DecimalesMoneda)
            i.DRGlobal3Ingreso = Math.Round(dMonto3, ParamGeneral.DecimalesMoneda)
            i.DRGlobal4Ingreso = Math.Round(dMonto4, ParamGeneral.DecimalesMoneda)
            i.DRGlobal5Ingreso = Math.Round(dMonto5, ParamGeneral.DecimalesMoneda)

        Next

    End Sub
End Class
