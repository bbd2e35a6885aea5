' Compiles a text expression into a postfix list of constants, variable handles and operator or
' function calls, then evaluates that list against a value stack. Compile feeds the tokens from
' nexttoken into DoEval, which handles one precedence level per recursion step down to DoElement
' and DoFunction. DoCalc and Store_Compile append each call after its operands and check operand
' classes against the XTabFx table, which LoadOperator and LoadFunction fill from the constructor.
' Execute rebuilds the list from the packed array that Compile returned, gets variable values from
' the host through GetVarValue, and runs each call through FunctionCalculate, which hands unknown
' functions to CustomEval. Parsing state lives in instance fields, so one instance compiles one
' expression at a time. Only the first error passed to SetError is kept in ErrCode, ErrText and
' ErrPos.
Namespace elvavelBLPOSCore

Public Class XEval
    ''' <summary>
    ''' Mask &amp;HF7 clears only the xeClass_BitVector bit (8), which turns a vector class into its
    ''' scalar class: 10 (numeric vector) And &amp;HF7 = 2. Class checks compare the masked declared
    ''' class with xeClass_Variant, so both 'v' and 'V' accept any operand.
    ''' </summary>
    Private Const ClassToScalar As Integer = &HF7

#Region "Declaraciones"
    ''' <summary>
    ''' Operand classes. Values 1 to 5 are scalars, and BitVector is a flag ORed onto them, so a
    ''' string vector is 11. The V-functions handle vector values as text in which each item ends
    ''' with vbLf.
    ''' </summary>
    Public Enum xeClass_Type
        xeClass_Error = 1
        xeClass_Numeric = 2
        xeClass_String = 3
        xeClass_Boolean = 4
        xeClass_Variant = 5
        xeClass_BitVector = 8
    End Enum

    ''' <summary>
    ''' One slot of the evaluation stack used by Execute, holding the value and its class.
    ''' </summary>
    Public Structure xeStack_Type
        Public Clase As xeClass_Type
        Public Value As Object
    End Structure

    ''' <summary>
    ''' One postfix instruction. Mode says whether it pushes a constant, pushes a variable looked up
    ''' by handle, or calls XTabFx entry Value with nParam operands popped. iTxt is the source
    ''' position, stored 1-based for error reports.
    ''' </summary>
    Public Structure xeStackCompile_Type
        Public Mode As xeClassStack_Type
        Public Clase As xeClass_Type
        Public Value As Object
        Public iTxt As Integer
        Public nParam As Integer
    End Structure

    ''' <summary>
    ''' Registry entry for an operator or function. OClass(1..nOperMax) holds the accepted class of
    ''' each operand. Level orders binary precedence, and a higher level binds looser. IdxUAlias
    ''' links a symbol to its unary form. FHandle is the value that FunctionValidate and
    ''' FunctionCalculate dispatch on.
    ''' </summary>
    Private Structure XTabFx_Type
        Public IsFunction As Boolean
        Public Id As String
        Public FClass As xeClass_Type
        Public nOperMin As Integer
        Public nOperMax As Integer
        Public OClass() As xeClass_Type
        Public Level As Integer
        Public IsVFunction As Boolean
        Public desc As String
        Public IdxUAlias As Integer
        Public FHandle As Object
    End Structure

    ''' <summary>
    ''' Slot 0 is never filled, so a lookup result of 0 means "not an operator or function".
    ''' LoadOperator grows the array by 100 and LoadFunction by 1, and New trims it to nXTabFx.
    ''' </summary>
    Private XTabFx(100) As XTabFx_Type
    Private nXTabFx As Integer
    ''' <summary>
    ''' Postfix output of the compile in progress. Entries 1..iStackCompile are used and entry 0
    ''' stays empty.
    ''' </summary>
    Private StackCompile() As xeStackCompile_Type
    Private iStackCompile As Integer

    Private Enum xeToken_Type
        xeToken_end = 1
        xeToken_ID = 2
        xeToken_Num = 3
        xeToken_Str = 4
        xeToken_Chr = 5
        xeToken_bad = 6
        xeToken_Op = 7
        xeToken_Fx = 8
    End Enum

    Private Enum xeFx_Type
        xeFx_NOT = 1
        xeFx_AND = 2
        xeFx_OR = 3

        xeFx_EQ = 4
        xeFx_NE = 5
        xeFx_GT = 6
        xeFx_GE = 7
        xeFx_LT = 8
        xeFx_LE = 9

        xeFx_MINUS = 10
        xeFx_ADD = 11
        xeFx_SUBTRACT = 12
        xeFx_PRODUCT = 13
        xeFx_FDIV = 14
        xeFx_DIV = 15
        xeFx_MOD = 16
        xeFx_RAISE = 17

        xeFx_ABS = 18
        xeFx_SQRT = 19
        xeFx_LN = 20
        xeFx_EXP = 21
        xeFx_INT = 22
        xeFx_ROUND = 23

        xeFx_CONCAT = 24
        xeFx_LIKE = 25
        xeFx_MID = 26
        xeFx_APPEND = 27
        xeFx_LEN = 28

        xeFx_UCASE = 29
        xeFx_LCASE = 30
        xeFx_INSTR = 31
        xeFx_VAL = 32
        xeFx_STR = 33
        xeFx_TRIM = 34
        xeFx_NUM2TEXT = 35

        xeFx_MIN = 36
        xeFx_MAX = 37

        xeFx_DV = 38
        xeFx_FORMATDV = 39
        xeFx_ISDV = 40
        xeFx_IIF = 41

        xeFx_DATE2TEXT = 42
        xeFx_TEXT2DATE = 43

        xeFx_VSUM = 44
        xeFx_VMAX = 45
        xeFx_VMIN = 46
        xeFx_VCOUNT = 47
        xeFx_VFIND = 48
        xeFx_VINDEX = 49

        xeFx_PMT = 50
        xeFx_PV = 51
        xeFx_FV = 52
    End Enum

    ''' <summary>
    ''' Instruction modes sit in the high nibble, so Compile can OR them with a class (at most 13)
    ''' into one number, and Execute splits them again with xeClassStack_All. For example, Fx
    ''' (&amp;H10) Or Numeric (2) gives 18.
    ''' </summary>
    Public Enum xeClassStack_Type
        xeClassStack_Fx = &H10
        xeClassStack_Const = &H20
        xeClassStack_Var = &H30
        xeClassStack_All = &HF0
    End Enum

    ''' <summary>
    ''' Maps upper-cased operator and function names to XTabFx indices. When a symbol has both a
    ''' unary and a binary form, the key points to the binary entry.
    ''' </summary>
    Private XTabFx_List As New Collection

#End Region


#Region "Parametros globales"
    ''' <summary>
    ''' Class of the last compiled or executed result. SetError sets it to xeClass_Error.
    ''' </summary>
    Public ClassCode As xeClass_Type
    Public ErrText As String
    Public ErrCode As Long
    Public ErrPos As Integer
    Public StoreErrPos As Boolean
    ''' <summary>
    ''' True while DoFunction parses the arguments of a vector function, meaning one with an
    ''' upper-case operand class. VCount counts how deeply such calls are nested.
    ''' </summary>
    Public InVFunction As Boolean


    'Variables globales para compilación
    Private TxtStr As String
    ''' <summary>
    ''' Holds the UTF-16 bytes of the expression with every zero byte removed and one zero sentinel
    ''' appended. For characters whose high byte is zero, each character becomes one byte, so index
    ''' n matches Mid(TxtStr, n + 1).
    ''' </summary>
    Private TxtVec() As Byte
    ''' <summary>
    ''' iTxt is the scan cursor. iTxtOld is where the current token started, and error positions use
    ''' it.
    ''' </summary>
    Private iTxt As Integer
    Private iTxtOld As Integer

    Private TokenType As xeToken_Type
    Private TokenIdx As Integer
    Private TokenID As String
    Private TokenVal As Double

    'Variables para la secuencia de compilación
    Private Const LevelNull As Integer = 0
    ''' <summary>
    ''' Largest operator Level loaded. DoEval(LevelMax) parses a complete expression, with the
    ''' loosest operators handled at the outermost recursion step.
    ''' </summary>
    Private LevelMax As Integer = 0

    'Constantes inicio temporal 
    Private Const Op_Null As Integer = 0

    ''' <summary>
    ''' Holds the second and later characters of symbolic operator names such as '&lt;&gt;' or
    ''' '&gt;='. nexttoken keeps extending a symbol token while the next character is in this list.
    ''' </summary>
    Private Op_CharList As String

    'Evaluación 
    Private VCount As Integer

#End Region

#Region "Declaraciones de errores"
    ''' <summary>
    ''' Error codes stored in ErrCode. SetError maps each one to its message text, and hosts can
    ''' return their own codes through the events.
    ''' </summary>
    Private Const XErcInternal As Integer = 29299

    Private Const XErcStack As Integer = 29291

    Private Const XErcChar As Integer = 29201
    Private Const XErcNotOp As Integer = 29202
    Private Const XErcNParam As Integer = 29203
    Private Const XErcParent As Integer = 29204
    Private Const XErcQuoted As Integer = 29205

    Private Const XErcName As Integer = 29211
    Private Const XErcValue As Integer = 29212

    Private Const XErcDiv As Integer = 29215
    Private Const XErcNum As Integer = 29216
    Private Const XErcRef As Integer = 29217

    Private Const XErcCustom As Integer = 29220
#End Region

    ''' <summary>
    ''' Compile raises GetVarHandle for each identifier that is not TRUE, FALSE or a function call.
    ''' The handler must set erc to 0 to accept the name and can fill Handle and Classe. If erc is
    ''' left at -1, Compile reports XErcName.
    ''' </summary>
    Public Event GetVarHandle(ByVal IdVar As String, ByRef Handle As Object, ByRef Classe As xeClass_Type, ByRef erc As Long)
    ''' <summary>
    ''' Execute raises GetVarValue with the handle stored at compile time. erc starts at -1 and the
    ''' handler must clear it; the returned Value is then coerced to the compiled class.
    ''' </summary>
    Public Event GetVarValue(ByVal Handle As Object, ByRef Classe As xeClass_Type, ByRef Value As Object, ByRef erc As Long)

    ''' <summary>
    ''' FunctionCalculate raises CustomEval for any entry whose FHandle matches no built-in code.
    ''' erc starts as XErcCustom, Param is a 1-based array of operand values, and Classe starts as
    ''' the compiled class and can be changed. Value is then coerced to the final Classe.
    ''' </summary>
    Public Event CustomEval(ByVal FHandle As Object, ByVal Param As Object, ByRef Value As Object, ByRef Classe As xeClass_Type, ByRef erc As Long, ByRef Msg As String)

#Region "Compilador"
    ''' <summary>
    ''' Returns 0 and fills CompiledCode, or returns the first error code. The array is 1-based with
    ''' shape (n, 1), or (n, 2) when StoreErrPos is set. Column 0 holds Mode Or Clase. Column 1
    ''' holds the constant, the variable handle, or for calls the index * 256 plus the operand
    ''' count. Column 2 holds the source position.
    ''' </summary>
    Public Function Compile(ByVal Expr As String, ByRef CompiledCode As Object) As Long
        On Error GoTo ProcError

        ' Every per-compile field is reset here so that nothing from the previous expression
        ' carries over.
        ErrCode = 0
        ErrText = ""
        ErrPos = 0
        InVFunction = False
        VCount = 0

        ' Starts with 50 slots; Store_Compile adds 50 more whenever it is full.
        ReDim StackCompile(50)
        iStackCompile = 0

        iTxt = 0 : iTxtOld = 0
        TxtStr = Expr
        TxtVec = System.Text.Encoding.Unicode.GetBytes(Expr)
        ' Dropping the zero bytes leaves one byte per character for text whose characters have a
        ' zero high byte. The element added next is a 0 sentinel that nexttoken treats as end of
        ' text and that stops its scanning loops.
        EliminarCeros(TxtVec)
        ReDim Preserve TxtVec(UBound(TxtVec) + 1)

        ' Any type other than end works here; it only keeps nexttoken from returning at once.
        TokenType = xeToken_Type.xeToken_bad
        nexttoken()
        ' One call parses the whole expression. A token still left afterwards, such as the ')' in
        ' 'a)', means the grammar ended before the text did.
        DoEval(LevelMax)

        If TokenType <> xeToken_Type.xeToken_end Then
            SetError(XErcChar, iTxtOld)
        End If

        Compile = ErrCode
        If ErrCode Then
            GoTo ProcExit
        End If

        ' The last instruction emitted is the outermost operation, so its class is the class of
        ' the whole expression.
        ClassCode = StackCompile(iStackCompile).Clase

        '--- Rescatar StackCompile a CompiledCode
        If StoreErrPos Then
            ReDim CompiledCode(iStackCompile, 2)
        Else
            ReDim CompiledCode(iStackCompile, 1)
        End If
        Dim i As Integer
        For i = 1 To iStackCompile
            With StackCompile(i)
                ' Packs mode and class into one number; a numeric constant gives &H20 Or 2 = 34.
                CompiledCode(i, 0) = (.Mode Or .Clase)
                If .Mode = xeClassStack_Type.xeClassStack_Fx Then
                    ' Function index and operand count share one number. Index 12 with 2 operands
                    ' gives 12 * 256 + 2 = 3074, which Execute splits with \ 256 and And 255.
                    ' Counts stay below 256 because LoadFunction allows at most 100 operands.
                    CompiledCode(i, 1) = .Value * 256L + .nParam
                Else
                    CompiledCode(i, 1) = .Value
                End If
                If StoreErrPos Then
                    CompiledCode(i, 2) = .iTxt
                End If
            End With
        Next i

        ' After a successful compile the live stack count is 0, so Debug_ShowStack without an
        ' argument lists no entries.
        iStackCompile = 0

ProcExit:
        Exit Function

' Run-time errors raised during parsing end up here and use the scan cursor as their position.
ProcError:
        SetError(Err.Number, iTxt)
        Compile = Err.Number

    End Function
#End Region


#Region "DoEval"
    ''' <summary>
    ''' Parses one precedence level by recursion. Level 0 is a single element. Level L first takes
    ''' an optional prefix operator whose unary form has level L, then a left-associative chain of
    ''' level-L binary operators, parsing each right operand at L - 1. Output is postfix: '2+3*4'
    ''' yields 2, 3, 4, *, +, because '*' (level 3) is consumed inside the right operand of '+'
    ''' (level 6).
    ''' </summary>
    Private Sub DoEval(ByVal Level As Integer)
        Dim xid As Integer
        If Level = LevelNull Then
            DoElement()
        Else
            Dim iTxtOp As Integer
            iTxtOp = iTxtOld
            ' A symbol with IdxUAlias counts as a prefix only at its unary level. '-' (unary level
            ' 2) is taken at level 2, and its operand is parsed at level 1 where '^' lives, so
            ' '-2^2' means -(2^2). At other levels the token is left for the binary loop or
            ' reported by DoElement.
            If (TokenType = xeToken_Type.xeToken_Op) AndAlso (XTabFx(TokenIdx).IdxUAlias > 0) Then
                If XTabFx(XTabFx(TokenIdx).IdxUAlias).Level = Level Then
                    xid = XTabFx(TokenIdx).IdxUAlias
                    nexttoken()
                End If
            End If
            DoEval(Level - 1)
            ' xid stays 0 unless a prefix operator was consumed. The one-slot class array makes
            ' DoCalc emit that operator with one operand.
            If xid Then
                Dim xxc(1) As xeClass_Type
                xxc(1) = StackCompile(iStackCompile).Clase
                ' The operand's class must equal the declared class, unless the declared class
                ' masks to Variant.
                If Not (((XTabFx(xid).OClass(1) And ClassToScalar) = xeClass_Type.xeClass_Variant) Or (XTabFx(xid).OClass(1) = xxc(1))) Then
                    SetError(XErcValue, iTxtOp)    '---Clase inválida
                Else
                    Call DoCalc(xid, xxc, iTxtOp)
                End If
            End If
            ' Looping at the same level makes these operators left-associative: 'a-b-c' emits a,
            ' b, -, c, -.
            While (TokenType = xeToken_Type.xeToken_Op) And (XTabFx(TokenIdx).Level = Level)
                Dim xop As Integer
                xop = TokenIdx
                iTxtOp = iTxtOld
                Dim xxc(2) As xeClass_Type
                xxc(1) = StackCompile(iStackCompile).Clase
                ' The left operand is checked before the operator is consumed. On a mismatch the
                ' sub returns at once, and SetError has already set the token to end, so the
                ' callers stop as well.
                If Not (((XTabFx(xop).OClass(1) And ClassToScalar) = xeClass_Type.xeClass_Variant) Or (XTabFx(xop).OClass(1) = xxc(1))) Then
                    SetError(XErcValue, iTxtOp)   '-- Clase inválida
                    Exit Sub
                End If
                nexttoken()
                DoEval(Level - 1)
                ' The right operand's class is the class of the last instruction its subexpression
                ' emitted.
                xxc(2) = StackCompile(iStackCompile).Clase
                If Not (((XTabFx(xop).OClass(2) And ClassToScalar) = xeClass_Type.xeClass_Variant) _
                Or (XTabFx(xop).OClass(2) = xxc(2))) Then
                    SetError(XErcValue, iTxtOp)
                    Exit Sub
                End If
                DoCalc(xop, xxc, iTxtOp)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Emits one operand: a number, a quoted string, a function call, TRUE or FALSE, a host
    ''' variable, or a parenthesised full expression. Any other token is an invalid character,
    ''' including a binary operator where an operand belongs or a prefix operator below its level.
    ''' End of text means the operand is missing.
    ''' </summary>
    Private Sub DoElement()
        Dim erc As Long
        Dim Clase As xeClass_Type
        Dim Value As Object
        Select Case TokenType
            Case xeToken_Type.xeToken_Num
                Store_Compile(xeClassStack_Type.xeClassStack_Const, xeClass_Type.xeClass_Numeric, TokenVal, iTxtOld)
                nexttoken()
            Case xeToken_Type.xeToken_Str
                Store_Compile(xeClassStack_Type.xeClassStack_Const, xeClass_Type.xeClass_String, TokenID, iTxtOld)
                nexttoken()
            Case xeToken_Type.xeToken_Fx
                DoFunction(TokenIdx)
            Case xeToken_Type.xeToken_ID
                ' TokenID is already upper-cased, so true, True and TRUE all become Boolean
                ' constants and never reach the host.
                If (TokenID = "TRUE") Or (TokenID = "FALSE") Then
                    Store_Compile(xeClassStack_Type.xeClassStack_Const, xeClass_Type.xeClass_Boolean, TokenID = "TRUE", iTxtOld)
                    nexttoken()
                Else
                    ' erc starts at -1 so that an event nobody handles is reported as an unknown
                    ' name. A handler's own nonzero code is passed through unchanged.
                    erc = -1
                    Clase = xeClass_Type.xeClass_Error
                    ' Value receives the handle. It is stored in the instruction and passed back
                    ' to GetVarValue on every Execute.
                    RaiseEvent GetVarHandle(TokenID, Value, Clase, erc)
                    If erc = 0 Then
                        Store_Compile(xeClassStack_Type.xeClassStack_Var, Clase, Value, iTxtOld)
                        nexttoken()
                    Else
                        If erc = -1 Then erc = XErcName
                        SetError(erc, iTxtOld)
                    End If
                End If
            Case xeToken_Type.xeToken_Chr
                If TokenID = "(" Then
                    nexttoken()
                    ' Parentheses restart at LevelMax, so any operator may appear inside them.
                    DoEval(LevelMax)
                    If (TokenType = xeToken_Type.xeToken_Chr) And (TokenID = ")") Then
                        nexttoken()
                    Else
                        If TokenType = xeToken_Type.xeToken_end Then
                            SetError(XErcParent, iTxtOld)
                        Else
                            SetError(XErcChar, iTxtOld)
                        End If
                    End If
                Else
                    SetError(XErcChar, iTxtOld)
                End If
            Case xeToken_Type.xeToken_end
                SetError(XErcNotOp, iTxtOld)
            Case Else
                SetError(XErcChar, iTxtOld)
        End Select
    End Sub

    ''' <summary>
    ''' Parses 'NAME(arg, ...)' for entry Fx. nexttoken has already checked that '(' follows the
    ''' name, so the two nexttoken calls skip the name and the bracket. Each argument is a full
    ''' expression, and its class is checked against OClass(i). The call is emitted with the actual
    ''' argument count, so FunctionCalculate sees omitted trailing operands through the UBound of
    ''' its parameter array.
    ''' </summary>
    Private Sub DoFunction(ByVal Fx As Integer)
        Dim i As Integer
        Dim iTxtOp As Integer
        iTxtOp = iTxtOld
        nexttoken()
        nexttoken()
        If XTabFx(Fx).IsVFunction Then
            VCount = VCount + 1
            InVFunction = True
        End If
        i = 1
        ' Param(0) is unused; slots 1..nOperMax receive the argument classes.
        Dim Param(XTabFx(Fx).nOperMax) As xeClass_Type
        Dim iTxtPar As Integer
        ' i is the number of the argument being parsed. It passes nOperMax only when a comma
        ' follows the last allowed argument.
        While i <= XTabFx(Fx).nOperMax
            iTxtPar = iTxtOld
            DoEval(LevelMax)
            Param(i) = StackCompile(iStackCompile).Clase
            If Not (((XTabFx(Fx).OClass(i) And ClassToScalar) = xeClass_Type.xeClass_Variant) _
            Or (XTabFx(Fx).OClass(i) = Param(i))) Then
                SetError(XErcValue, iTxtPar)
            End If
            If (TokenType <> xeToken_Type.xeToken_Chr) Or (TokenID <> ",") Then
                Exit While
            Else
                nexttoken()
                i = i + 1
            End If
        End While

        ' The call is valid only with nOperMin..nOperMax arguments followed by ')'. For MID(a, 2),
        ' i is 2, which lies within 2..3, so Param is cut to two entries and the call is emitted
        ' with 2 operands.
        If (i >= XTabFx(Fx).nOperMin) And (i <= XTabFx(Fx).nOperMax) _
        And (TokenType = xeToken_Type.xeToken_Chr) And (TokenID = ")") Then
            If i <> UBound(Param) Then ReDim Preserve Param(i)
            nexttoken()
            DoCalc(Fx, Param, iTxtOp)
        Else
            ' Too many arguments, or a ')' after too few, is a count error. End of text means the
            ' bracket is missing, and anything else is an unexpected character.
            If i > XTabFx(Fx).nOperMax Then
                SetError(XErcNParam, iTxtOld)
            Else
                If (TokenType = xeToken_Type.xeToken_Chr) And (TokenID = ")") Then
                    SetError(XErcNParam, iTxtOld)
                Else
                    If TokenType = xeToken_Type.xeToken_end Then
                        SetError(XErcParent, iTxtOld)
                    Else
                        SetError(XErcChar, iTxtOld)
                    End If
                End If
            End If
        End If
        ' This runs on every path, errors included, so the nesting count returns to its value from
        ' before this call.
        If XTabFx(Fx).IsVFunction Then
            VCount = VCount - 1
            InVFunction = VCount > 0
        End If
    End Sub

    ''' <summary>
    ''' Works out the result class and emits the call with as many operands as ParamClass has
    ''' entries after slot 0. A declared Variant result takes the class of the last operand, so
    ''' IIF(c, 'x', 'y') starts as a string. FunctionValidate can then reject the operands or settle
    ''' the class.
    ''' </summary>
    Private Sub DoCalc(ByVal Fx As Integer, ByVal ParamClass() As xeClass_Type, ByVal iTxt_fx As Integer)
        On Error GoTo ProcError
        Dim erc As Long
        Dim xr As xeClass_Type = XTabFx(Fx).FClass
        If (xr And ClassToScalar) = xeClass_Type.xeClass_Variant Then xr = ParamClass(UBound(ParamClass))

        erc = 0
        Call FunctionValidate(XTabFx(Fx).FHandle, ParamClass, xr, erc)

        ' The instruction is stored even when validation fails, so the caller still finds a class
        ' on top of the compile stack. The error is recorded after the instruction is stored.
        Store_Compile(xeClassStack_Type.xeClassStack_Fx, xr, Fx, iTxt_fx, UBound(ParamClass))

        If erc Then SetError(erc, iTxt_fx)

ProcExit:

        Exit Sub
ProcError:

        SetError(Err.Number, iTxt_fx)
        ' On a run-time error the call is still emitted, with class Error, for the same reason.
        Store_Compile(xeClassStack_Type.xeClassStack_Fx, xeClass_Type.xeClass_Error, Fx, iTxt_fx, UBound(ParamClass))

    End Sub

    ''' <summary>
    ''' Appends one instruction, growing the array by 50 when the next slot would fall past its end.
    ''' The source position is stored 1-based.
    ''' </summary>
    Private Sub Store_Compile(ByVal Mode As xeClassStack_Type, ByVal Clase As xeClass_Type, ByVal Value As Object, ByVal iTxt As Integer, Optional ByVal nParam As Integer = 0)
        If iStackCompile >= UBound(StackCompile) Then ReDim Preserve StackCompile(iStackCompile + 50)
        iStackCompile = iStackCompile + 1

        With StackCompile(iStackCompile)
            .Mode = Mode
            .Clase = Clase
            .Value = Value
            .iTxt = iTxt + 1
            .nParam = nParam
        End With

    End Sub
#End Region

#Region "NextToken"
    ''' <summary>
    ''' Reads the next token into TokenType, TokenID, TokenVal and TokenIdx and leaves iTxt just
    ''' after it. Once the token is end, either at the sentinel or because SetError set it, further
    ''' calls do nothing; that is how an error stops the parse.
    ''' </summary>
    Private Sub nexttoken()
        Dim c As Byte
        If TokenType = xeToken_Type.xeToken_end Then Exit Sub
        ' Only the space byte is skipped; other whitespace falls into the character case.
        While TxtVec(iTxt) = 32
            iTxt = iTxt + 1
        End While
        iTxtOld = iTxt

        If iTxt >= UBound(TxtVec) Then
            TokenType = xeToken_Type.xeToken_end
            Exit Sub
        End If

        Select Case TxtVec(iTxt)
            ' An identifier starts with a letter and continues through letters, digits, '_' and
            ' '.', so 'a.b_1' is one name. The name is upper-cased.
            Case 65 To 90, 97 To 122 ' Letras A..Z
                Do
                    iTxt = iTxt + 1
                    c = TxtVec(iTxt)
                Loop Until ((c < 65 Or c > 90) And (c < 97 Or c > 122) And (c < 48 Or c > 57) And Not c = 95 And Not c = 46)

                TokenID = UCase(Mid(TxtStr, iTxtOld + 1, iTxt - iTxtOld))
                TokenType = xeToken_Type.xeToken_ID
            ' Digits and dots form a number read with Val, which stops at the second dot, so
            ' '1.2.3' gives 1.2. A leading sign is not part of the number; it is the unary
            ' operator.
            Case 48 To 57   '0..9
                Do
                    iTxt = iTxt + 1
                    c = TxtVec(iTxt)
                Loop Until ((c < 48 Or c > 57) And Not c = 46)
                TokenVal = Val(Mid(TxtStr, iTxtOld + 1, iTxt - iTxtOld))
                TokenType = xeToken_Type.xeToken_Num
            ' A string runs to the next copy of the same quote character, so the other quote kind
            ' may appear inside. There is no escape for the same quote. Reaching the zero sentinel
            ' first means the literal was never closed.
            Case 39, 34 ' ' "
                Do
                    iTxt = iTxt + 1
                    c = TxtVec(iTxt)
                Loop While c <> TxtVec(iTxtOld) And c <> 0

                ' Mid skips the opening quote and the length leaves out both quotes. For 'ab'
                ' starting at byte 0, iTxt stops at 3 and 2 characters are taken.
                TokenID = Mid(TxtStr, iTxtOld + 2, iTxt - iTxtOld - 1)
                TokenType = xeToken_Type.xeToken_Str
                If iTxt >= UBound(TxtVec) Then
                    SetError(XErcQuoted, iTxtOld)
                Else
                    iTxt = iTxt + 1
                End If
            Case Else   'Char List
                ' Any other character starts a token that keeps growing while the next character
                ' is in Op_CharList. So '<>' stays one token, while '(' followed by '-' gives two.
                Do
                    iTxt = iTxt + 1
                    c = TxtVec(iTxt)
                Loop While InStr(1, Op_CharList, Chr(c), CompareMethod.Text)
                TokenID = UCase(Mid(TxtStr, iTxtOld + 1, iTxt - iTxtOld))
                TokenType = xeToken_Type.xeToken_Chr
        End Select

        ' Names and symbols are looked up in XTabFx_List. A missing key raises an error, which is
        ' caught here and turned into index 0.
        If (TokenType = xeToken_Type.xeToken_Chr) Or (TokenType = xeToken_Type.xeToken_ID) Then

            On Error Resume Next
            Err.Clear()
            TokenIdx = XTabFx_List.Item((TokenID))
            If Err.Number Then
                TokenIdx = 0
            End If
            On Error GoTo 0
            If TokenIdx >= 1 Then
                ' A function name becomes a call token only when '(' follows, possibly after
                ' spaces. Otherwise it stays an identifier, so 'ABS' on its own goes to
                ' GetVarHandle as a variable.
                If XTabFx(TokenIdx).IsFunction = False Then
                    TokenType = xeToken_Type.xeToken_Op
                Else
                    While TxtVec(iTxt) = 32
                        iTxt = iTxt + 1
                    End While
                    If (iTxt <= UBound(TxtVec) - 1) And (TxtVec(iTxt) = Asc("(")) Then
                        TokenType = xeToken_Type.xeToken_Fx
                    End If
                End If
            End If
        End If

    End Sub
#End Region

#Region "Ejecutor"
    ''' <summary>
    ''' Runs a CompiledCode array and returns 0 with pValue set, or returns an error code. The
    ''' instructions are first decoded into a local StackCompile and then run in order. Constants
    ''' and variable values are pushed, and each call pops its nParam operands and pushes one
    ''' result, so a valid list leaves its result in Stack(1). Function indices refer to this
    ''' instance's XTabFx, so they match only an instance loaded with the same table.
    ''' </summary>
    Public Function Execute(ByVal CompiledCode As Object, ByRef pValue As Object) As Long
        On Error GoTo ProcError
        Dim erc As Long
        Dim Stack() As xeStack_Type
        Dim iStack As Integer
        Dim iTxt As Integer
        Dim StackCompile() As xeStackCompile_Type
        Dim iStackCompile As Integer
        Dim Value As Object
        Dim txtMsg As String
        Dim i As Integer
        Dim j As Integer
        pValue = ""
        ''--- Rescatar StackCompile a CompiledCode
        ErrCode = 0
        ErrText = ""
        ErrPos = 0
        ReDim StackCompile(UBound(CompiledCode, 1))
        ' Used only as a flag: -(True) gives 1 when the array has a position column, and 0
        ' otherwise.
        iStackCompile = -(UBound(CompiledCode, 2) > 1)
        For i = 1 To UBound(CompiledCode, 1)
            With StackCompile(i)
                ' Splits the packed number: 34 gives mode 34 And &HF0 = &H20 (constant) and class
                ' 34 And Not &HF0 = 2 (numeric).
                .Mode = CompiledCode(i, 0) And xeClassStack_Type.xeClassStack_All
                .Clase = CompiledCode(i, 0) And Not xeClassStack_Type.xeClassStack_All
                If .Mode = xeClassStack_Type.xeClassStack_Fx Then
                    .Value = CompiledCode(i, 1) \ 256L
                    .nParam = CompiledCode(i, 1) And 255L
                Else
                    .Value = CompiledCode(i, 1)
                End If

                If iStackCompile >= 1 Then .iTxt = CompiledCode(i, 2)
            End With
        Next i

        ReDim Stack(50)
        iStack = 0
        Dim sc() As xeStack_Type
        For i = 1 To UBound(CompiledCode, 1)
            With StackCompile(i)
                iTxt = .iTxt
                Select Case .Mode
                    Case xeClassStack_Type.xeClassStack_Const
                        If iStack >= UBound(Stack) Then ReDim Preserve Stack(iStack + 50)
                        iStack = iStack + 1
                        Stack(iStack).Clase = .Clase
                        Stack(iStack).Value = .Value
                    Case xeClassStack_Type.xeClassStack_Var
                        ' erc starts at -1 so that a variable no handler supplies is an error; the
                        ' handler must set it to 0.
                        erc = -1
                        Value = ""
                        RaiseEvent GetVarValue(.Value, .Clase, Value, erc)
                        If erc Then
                            SetError(erc, .iTxt)
                            Execute = erc
                            Exit Function
                        End If
                        erc = 0
                        Select Case .Clase
                            ' The case value is the single number 8 Or 3 = 11, so only string
                            ' vectors skip conversion here. A plain string (3) reaches Case Else
                            ' and passes the masked check unchanged.
                            Case xeClass_Type.xeClass_BitVector Or xeClass_Type.xeClass_String
                            Case xeClass_Type.xeClass_Numeric
                                ' Date values are kept as dates, other numeric-looking values
                                ' become Double, and anything else is a class error.
                                If IsDate(Value) Then
                                ElseIf IsNumeric(Value) Then
                                    Value = CDbl(Value)
                                Else
                                    erc = XErcValue
                                End If

                            Case xeClass_Type.xeClass_Boolean
                                ' Numbers are true when nonzero. Text is true unless it reads
                                ' 'false' in any letter case, so an empty string is true.
                                If IsNumeric(Value) Then
                                    Value = CInt(Value) <> 0
                                Else
                                    Value = Not (UCase(Value) = "FALSE")
                                End If
                            Case Else
                                ' The remaining classes pass only when their scalar part is
                                ' numeric, string or boolean. Variant (5) and variant vectors
                                ' fail, since 13 And &HF7 = 5.
                                Select Case .Clase And ClassToScalar
                                    Case xeClass_Type.xeClass_Numeric, xeClass_Type.xeClass_String, xeClass_Type.xeClass_Boolean
                                    Case Else
                                        erc = XErcValue
                                End Select
                        End Select
                        If erc Then
                            SetError(erc, .iTxt)
                            Execute = erc
                            Exit Function
                        End If
                        If iStack >= UBound(Stack) Then ReDim Preserve Stack(iStack + 50)
                        iStack = iStack + 1
                        Stack(iStack).Clase = .Clase
                        Stack(iStack).Value = Value
                    Case xeClassStack_Type.xeClassStack_Fx
                        ' A malformed array can ask for more operands than the stack holds. That
                        ' is reported as an internal error instead of reading below slot 1.
                        If iStack < .nParam Then
                            SetError(XErcInternal, 0) 'Execute <invalido>
                            Execute = XErcInternal
                            Exit Function
                        End If

                        ' sc is 1-based and keeps the operand order: with stack [2, 3, 4] and a
                        ' two-operand '*', sc(1) = 3 and sc(2) = 4.
                        ReDim sc(.nParam)
                        For j = 1 To .nParam
                            sc(j) = Stack(iStack - .nParam + j)
                        Next j
                        erc = -1
                        Value = ""
                        txtMsg = ""
                        ' .Clase is passed by reference, so functions such as IIF or MIN can set
                        ' the class that is stored with their result.
                        Call FunctionCalculate(XTabFx(.Value).FHandle, sc, Value, .Clase, erc, txtMsg)
                        If erc Then
                            SetError(erc, .iTxt, txtMsg)
                            txtMsg = ""
                            Execute = erc
                            Exit Function
                        End If
                        ' Pops nParam entries and pushes one. From [2, 3, 4] the product leaves
                        ' iStack = 3 - 2 + 1 = 2 and the stack [2, 12].
                        iStack = iStack - .nParam + 1
                        Stack(iStack).Clase = .Clase
                        Stack(iStack).Value = Value
                    Case Else
                        SetError(XErcInternal, .iTxt) 'Execute <invalido>
                        Execute = XErcInternal
                        Exit Function
                End Select
            End With
        Next i

        ' A Boolean result, such as a lone TRUE constant, is returned as -1 or 0, the same form
        ' FunctionCalculate gives its boolean results.
        If VarType(Stack(1).Value) = VariantType.Boolean Then
            If Stack(1).Value Then
                Stack(1).Value = -1
            Else
                Stack(1).Value = 0
            End If
        End If
        pValue = Stack(1).Value
        ClassCode = Stack(1).Clase
        Execute = 0

ProcExit:
        Exit Function

ProcError:
        Execute = Err.Number
        SetError(Err.Number, iTxt)

    End Function

    ''' <summary>
    ''' Compiles and runs an expression in one call. The compiled array is discarded, so evaluating
    ''' the same text again compiles it again.
    ''' </summary>
    Public Function IExecute(ByVal Expr As String, ByRef Value As Object) As Long
        Dim Codigo As Object
        Dim erc As Long

        erc = Compile(Expr, Codigo)
        If erc = 0 Then
            erc = Execute(Codigo, Value)
        End If
        Return erc
    End Function
#End Region

#Region "LoadFunction"
    ''' <summary>
    ''' Registers a function. OClass has one class letter per operand: n, c, b or v for scalars,
    ''' upper case for vectors. Its length is the maximum operand count and nOperMin is the minimum.
    ''' Any upper-case letter marks a vector function. Invalid letters or counts raise XErcInternal,
    ''' and a name that is already registered makes the Collection raise its duplicate-key error.
    ''' </summary>
    Public Sub LoadFunction(ByVal Id As String, ByVal FClass As String, ByVal OClass As String, ByVal nOperMin As Integer, ByVal desc As String, Optional ByVal FHandle As VariantType = VariantType.Empty)
        If (Id = "") Or Len(OClass) < 1 Or nOperMin < 1 Or nOperMin > Len(OClass) Or Len(OClass) > 100 Then
            Err.Raise(XErcInternal, "XEval_LoadFunction", "Error en parámetros al cargar configuración de función " & Id)
        End If

        ' Grows one slot at a time; New trims the unused slots after the built-ins are loaded.
        If nXTabFx >= UBound(XTabFx) Then
            ReDim Preserve XTabFx(nXTabFx + 1)
        End If
        nXTabFx = nXTabFx + 1
        With XTabFx(nXTabFx)
            .IsFunction = True
            .Id = UCase(Id)
            .FClass = Str2Class(FClass)
            .nOperMin = nOperMin
            .nOperMax = Len(OClass)
            .desc = desc
            ' A handle of VariantType.Empty (0) means none was given, so the Id text is stored
            ' instead. FunctionCalculate then matches no built-in code and raises CustomEval.
            .FHandle = IIf(FHandle = VariantType.Empty, Id, FHandle)
            If .FClass = 0 Then
                Err.Raise(XErcInternal, "XEval_LoadFunction", "Clase resultante inválido en función " & Id)
            End If
            ReDim .OClass(Len(OClass))
            .IsVFunction = False
            Dim i As Integer
            For i = 1 To Len(OClass)
                If InStr("NCBV", Mid(OClass, i, 1)) > 0 Then
                    .IsVFunction = True
                End If
                .OClass(i) = Str2Class(Mid(OClass, i, 1))
                If .OClass(i) = 0 Then
                    Err.Raise(XErcInternal, "XEval_LoadFunction", "Clase de parámetro inválido en función " & Id)
                End If
            Next i
        End With
        XTabFx_List.Add(nXTabFx, UCase((Id)))

    End Sub

#End Region

#Region "LoadOperator"
    ''' <summary>
    ''' Registers a unary operator (one class letter) or a binary operator (two equal letters) at
    ''' precedence Level 1..20, where a lower level binds tighter. A name may be registered once as
    ''' unary and once as binary. The second Add then fails with error 457 and the two entries are
    ''' linked through IdxUAlias. Whichever comes first, the name key ends on the binary entry, as
    ''' with '-' at levels 2 and 6.
    ''' </summary>
    Public Sub LoadOperator(ByVal Id As String, _
    ByVal FClass As String, ByVal OClass As String, _
    ByVal Level As Integer, ByVal desc As String, Optional ByVal FHandle As VariantType = VariantType.Empty)

        If Id = "" Or Level < 1 Or Level > 20 Or (Len(OClass) <> 1 And Len(OClass) <> 2) Then
            Err.Raise(XErcInternal, "XEval_LoadOperator", "Error en parámetros al cargar configuración de operador " & Id)
        End If
        If Len(OClass) = 2 And Not Mid(OClass, 1, 1) = Mid(OClass, 2, 1) Then
            Err.Raise(XErcInternal, "XEval_LoadOperator", "Error en parámetros al cargar configuración de operador " & Id)
        End If

        If nXTabFx >= UBound(XTabFx) Then
            ReDim Preserve XTabFx(nXTabFx + 100)
        End If
        If LevelMax < Level Then LevelMax = Level
        nXTabFx = nXTabFx + 1
        With XTabFx(nXTabFx)
            .IsFunction = False
            .Id = UCase(Id)
            .Level = Level
            .nOperMin = Len(OClass)
            .nOperMax = Len(OClass)
            .FClass = Str2Class(FClass)
            ReDim .OClass(Len(OClass))
            .OClass(1) = Str2Class(Left(OClass, 1))
            If Len(OClass) > 1 Then .OClass(2) = Str2Class(Mid(OClass, 2, 1))
            .desc = desc
            .FHandle = IIf(FHandle = VariantType.Empty, Id, FHandle)
            If .FClass = 0 Or .OClass(1) = 0 Then
                Err.Raise(XErcInternal, "XEval_LoadOperator", "Error en parámetros al cargar configuración de operador " & Id)
            End If
            ' A unary entry is its own unary alias, so DoEval finds it through IdxUAlias just like
            ' the unary half of a shared symbol.
            If .nOperMin <= 1 Then .IdxUAlias = nXTabFx
        End With
        Id = UCase((Id))
        On Error Resume Next
        XTabFx_List.Add(nXTabFx, Id)
        Dim erc As Long
        erc = Err.Number
        On Error GoTo 0

        ' On a duplicate name: if the new entry is unary, the existing entry points to it. If the
        ' new entry is binary, it takes over the key and points to the earlier unary entry.
        If erc = 457 Then
            If XTabFx(nXTabFx).nOperMin <= 1 Then
                XTabFx(XTabFx_List.Item(Id)).IdxUAlias = nXTabFx
            Else
                XTabFx(nXTabFx).IdxUAlias = XTabFx_List.Item(Id)
                XTabFx_List.Remove(Id)
                XTabFx_List.Add(nXTabFx, Id)
            End If
        End If
        ' For names that start with a non-letter, the characters after the first are added to
        ' Op_CharList. '<>' adds '>' and '>=' adds '=', so nexttoken keeps each of them as one
        ' token.
        If UCase(Left(XTabFx(nXTabFx).Id, 1)) < "A" Or UCase(Left(XTabFx(nXTabFx).Id, 1)) > "Z" Then
            Op_CharList = Op_CharList & UCase(Mid(XTabFx(nXTabFx).Id, 2))
        End If

    End Sub

#End Region

#Region "SetError"
    ''' <summary>
    ''' Records an error, but only the first one is kept, because later calls return once ErrCode is
    ''' nonzero. It always sets the token to end, so the parse unwinds without consuming more text.
    ''' Msg defaults to the text for a known code, or 'Error n' otherwise, and ErrPos is Pos + 1.
    ''' </summary>
    Private Sub SetError(ByVal erc As Long, ByVal Pos As Integer, Optional ByVal Msg As String = "")
        TokenType = xeToken_Type.xeToken_end
        If ErrCode Then Exit Sub
        If Len(Msg) = 0 Then
            Select Case erc
                Case XErcInternal
                    Msg = "Error interno"
                Case XErcStack
                    Msg = "Stack overflow"
                Case XErcChar
                    Msg = "Caracter inválido"
                Case XErcNotOp
                    Msg = "Operando no encontrado"
                Case XErcNParam
                    Msg = "Parametros faltantes o sobrantes en función"
                Case XErcParent
                    Msg = "Paréntesis derecho no encontrado"
                Case XErcQuoted
                    Msg = "Cremilla de literal no encontrada"
                Case XErcName
                    Msg = "Identificador desconocido"
                Case XErcValue
                    Msg = "Tipo de operando inválido o valor erróneo"
                Case XErcDiv
                    Msg = "División por cero o caso similar"
                Case XErcNum
                    Msg = "Error en valor numérico"
                Case XErcRef
                    Msg = "Referencia a dato con error"
                Case XErcCustom
                    Msg = "Error al evaluar función catalogada en Script"
                Case Else
                    Msg = "Error " & Str(erc) & " "
            End Select
        End If
        ErrCode = erc
        ErrText = Msg
        ErrPos = Pos + 1
        ClassCode = xeClass_Type.xeClass_Error
    End Sub
#End Region

#Region "Debug"
    ''' <summary>
    ''' Prints one line per instruction to the debug output. With the argument at its default 0 it
    ''' reads the live compile stack; otherwise it reads a packed CompiledCode array. Each line
    ''' shows index, source position, class letter, mode and value. Calls appear by name with their
    ''' operand count, variables by handle, and string constants in quotes.
    ''' </summary>
    Public Sub Debug_ShowStack(Optional ByVal CompiledCode As Object = 0)
        On Error Resume Next
        Dim ScompMode As xeClassStack_Type
        Dim Sclase As xeClass_Type
        Dim i As Integer
        Dim nParam As Integer
        Dim iTxt As Integer
        Dim sValue As Object
        Dim xmax As Integer, scode As Boolean
        Dim sxMode As String

        If CompiledCode = VariantType.Empty Then
            xmax = iStackCompile
            Debug.Print("--------- Compile : " & TxtStr)
        Else
            xmax = UBound(CompiledCode, 1)
            scode = UBound(CompiledCode, 2) > 1
            Debug.Print("--------- Compile (from CompiledCode)")
        End If
        For i = 1 To xmax
            If CompiledCode = VariantType.Empty Then
                With StackCompile(i)
                    ScompMode = .Mode
                    Sclase = .Clase
                    sValue = .Value
                    iTxt = .iTxt
                    nParam = .nParam
                End With
            Else
                ScompMode = CompiledCode(i, 0) And xeClassStack_Type.xeClassStack_All
                Sclase = CompiledCode(i, 0) And Not xeClassStack_Type.xeClassStack_All
                If ScompMode = xeClassStack_Type.xeClassStack_Fx Then
                    sValue = CompiledCode(i, 1) \ 256L
                    nParam = CompiledCode(i, 1) And 255L
                Else
                    sValue = CompiledCode(i, 1)
                    nParam = 0
                End If
                If scode Then
                    iTxt = CompiledCode(i, 2)
                End If
            End If
            Dim Sxclase As String
            ' A class equal to its masked self has no vector bit, so 2 prints 'n' and 10 prints
            ' 'N'.
            If (Sclase = (Sclase And ClassToScalar)) Then
                Sxclase = Mid("encbv", Sclase, 1)
            Else
                Sxclase = Mid("ENCBV", (Sclase And ClassToScalar), 1)
            End If
            If ScompMode = xeClassStack_Type.xeClassStack_Fx Then
                sValue = XTabFx(sValue).Id
            End If
            If ScompMode = xeClassStack_Type.xeClassStack_Var Then
                sValue = " (idx=" & sValue & ")"
            End If
            If ScompMode = xeClassStack_Type.xeClassStack_Const And LCase(Sxclase) = "c" Then
                sValue = "'" & sValue & "'"
            End If
            Select Case ScompMode
                Case xeClassStack_Type.xeClassStack_Fx
                    sxMode = "Fx[" & nParam & "]"
                Case xeClassStack_Type.xeClassStack_Const
                    sxMode = "Const"
                Case xeClassStack_Type.xeClassStack_Var
                    sxMode = "Var  "
            End Select
            Debug.Print(Format(i, "00") & ":" & Format(iTxt, "000") & ") " & Sxclase & "  " & sxMode & ":" & sValue)
        Next i

    End Sub

    ''' <summary>
    ''' Returns a signature text for XTabFx entry Index. Examples are 'MID( string , number , number
    ''' )' for a function, ' number + number ' for a binary operator and ' - number ' for a unary
    ''' one. An index outside 1..UBound returns Nothing.
    ''' </summary>
    Public Function GetFunctionModel(ByVal Index As Integer) As String
        If Index < 1 Or Index > UBound(XTabFx) Then Exit Function
        Dim i As Integer
        Dim sx As String

        If XTabFx(Index).IsFunction Then
            Dim Rtn As String
            Rtn = XTabFx(Index).Id & "( "
            For i = 1 To UBound(XTabFx(Index).OClass)
                Select Case (XTabFx(Index).OClass(i) And ClassToScalar)
                    Case xeClass_Type.xeClass_Numeric
                        sx = "number"
                    Case xeClass_Type.xeClass_Boolean
                        sx = "boolean"
                    Case xeClass_Type.xeClass_String
                        sx = "string"
                    Case xeClass_Type.xeClass_Variant
                        sx = "variant"
                    Case Else
                        sx = "?"
                End Select
                ' Vector classes get the prefix 'Vec', so 'N' reads 'Vecnumber'.
                If (XTabFx(Index).OClass(i) And xeClass_Type.xeClass_BitVector) Then sx = "Vec" & sx
                If i > 1 Then Rtn = Rtn & " , "
                Rtn = Rtn & sx
            Next i
            GetFunctionModel = Rtn & " )"


        Else
            Select Case XTabFx(Index).OClass(1)
                Case xeClass_Type.xeClass_Numeric
                    sx = "number"
                Case xeClass_Type.xeClass_Boolean
                    sx = "boolean"
                Case xeClass_Type.xeClass_String
                    sx = "string"
                Case xeClass_Type.xeClass_Variant
                    sx = "variant"
                Case Else
                    sx = "?"
            End Select
            If (XTabFx(Index).OClass(1) And xeClass_Type.xeClass_BitVector) Then sx = "Vec" & sx
            If XTabFx(Index).nOperMin > 1 Then
                GetFunctionModel = " " & sx & " " & XTabFx(Index).Id & " " & sx & " "
            Else
                GetFunctionModel = " " & XTabFx(Index).Id & " " & sx & " "
            End If
        End If

    End Function

#End Region

#Region "Str2Class"
    ''' <summary>
    ''' Maps one class letter to a class. n, c, b and v are scalars, and N, C, B and V are the same
    ''' classes with BitVector set. Any other text returns 0, which both loaders reject.
    ''' </summary>
    Private Function Str2Class(ByVal IdClass As String) As xeClass_Type
        Select Case IdClass
            Case "n"
                Return xeClass_Type.xeClass_Numeric
            Case "c"
                Return xeClass_Type.xeClass_String
            Case "b"
                Return xeClass_Type.xeClass_Boolean
            Case "v"
                Return xeClass_Type.xeClass_Variant
            Case "N"
                Return xeClass_Type.xeClass_Numeric Or xeClass_Type.xeClass_BitVector
            Case "C"
                Return xeClass_Type.xeClass_String Or xeClass_Type.xeClass_BitVector
            Case "B"
                Return xeClass_Type.xeClass_Boolean Or xeClass_Type.xeClass_BitVector
            Case "V"
                Return xeClass_Type.xeClass_Variant Or xeClass_Type.xeClass_BitVector
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Reverse of Str2Class, for display: 2 gives 'n' and 10 gives 'N'. Errors are ignored.
    ''' </summary>
    Private Function Class2Str(ByVal Clase As xeClass_Type) As String
        On Error Resume Next
        If (Clase = (Clase And ClassToScalar)) Then
            Class2Str = Mid("encbv", Clase, 1)
        Else
            Class2Str = Mid("ENCBV", (Clase And ClassToScalar), 1)
        End If
    End Function
#End Region

#Region "New Class"
    ''' <summary>
    ''' Loads the built-in operators and functions, then trims XTabFx to the entries in use.
    ''' Functions added later with LoadFunction grow it again.
    ''' </summary>
    Public Sub New()
        FunctionLoad()
        If nXTabFx = 0 Then
            Debug.Print("*** ERROR ****** XEval : No se definieron funciones ni operadores")
        End If
        ReDim Preserve XTabFx(nXTabFx)
    End Sub
#End Region

#Region "FunctionValidate"
    ''' <summary>
    ''' Applies compile-time class rules beyond the per-operand checks. Comparisons need both sides
    ''' in the same class. IIF needs equal branch classes and takes their class, and MIN and MAX
    ''' work the same way. VMAX, VMIN and VINDEX return the scalar class of their vector. A String
    ''' handle leaves i as Nothing, which matches none of the codes.
    ''' </summary>
    Private Sub FunctionValidate(ByVal FHandle As Object, ByVal Param() As xeClass_Type, ByRef Clase As xeClass_Type, ByRef erc As Long)
        Dim i As Object
        If Not TypeOf FHandle Is String Then i = FHandle

        If i = xeFx_Type.xeFx_EQ _
        OrElse i = xeFx_Type.xeFx_NE _
        OrElse i = xeFx_Type.xeFx_GT _
        OrElse i = xeFx_Type.xeFx_GE _
        OrElse i = xeFx_Type.xeFx_LT _
        OrElse i = xeFx_Type.xeFx_LE Then
            ' Each side of a comparison accepts any class, but they must agree, so 1 = 'a' fails
            ' at compile time.
            If Param(1) <> Param(2) Then erc = XErcValue
        ElseIf i = xeFx_Type.xeFx_IIF Then
            If Param(2) <> Param(3) Then
                erc = XErcValue
            Else
                Clase = Param(2)
            End If
        ElseIf i = xeFx_Type.xeFx_MIN OrElse i = xeFx_Type.xeFx_MAX Then
            If Param(1) <> Param(2) Then
                erc = XErcValue
            Else
                Clase = Param(1)
            End If
        ElseIf i = xeFx_Type.xeFx_VMAX _
         OrElse i = xeFx_Type.xeFx_VMIN _
         OrElse i = xeFx_Type.xeFx_VINDEX Then
            ' A numeric vector (10) gives 10 And &HF7 = 2, so the result is numeric.
            Clase = Param(1) And ClassToScalar
        End If
    End Sub
#End Region

#Region "FunctionCalculate"
    ''' <summary>
    ''' Computes one call from its operands Param(1..n), which arrive in stack order. It sets Value,
    ''' may change Clase, and sets erc (0 on success) with an optional message. Built-ins are chosen
    ''' by comparing FHandle to the xeFx_Type codes, and any other handle goes to CustomEval.
    ''' Boolean results become -1 or 0 at the end, which keeps the bitwise AND, OR and NOT
    ''' consistent with logic: -1 And 0 = 0, Not 0 = -1.
    ''' </summary>
    Private Sub FunctionCalculate(ByVal FHandle As Object, ByRef Param() As xeStack_Type, ByRef Value As Object, ByRef Clase As xeClass_Type, ByRef erc As Long, Optional ByRef Msg As String = "")
        Dim i As Object
        Dim s As String
        Dim j As Boolean
        erc = 0
        Msg = ""
        If Not TypeOf FHandle Is String Then i = FHandle

        If i = xeFx_Type.xeFx_AND Then
            Value = Param(1).Value And Param(2).Value
        ElseIf i = xeFx_Type.xeFx_OR Then
            Value = Param(1).Value Or Param(2).Value
        ElseIf i = xeFx_Type.xeFx_EQ Then
            Value = (Param(1).Value = Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_NE Then
            Value = (Param(1).Value <> Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_GT Then
            Value = (Param(1).Value > Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_GE Then
            Value = (Param(1).Value >= Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_LT Then
            Value = (Param(1).Value < Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_LE Then
            Value = (Param(1).Value <= Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_ADD Then
            ' With one operand this returns it unchanged, while MINUS and SUBTRACT below negate
            ' it. The operand count comes from the compiled instruction.
            If UBound(Param) = 1 Then
                Value = Param(1).Value
            Else
                Value = Param(1).Value + Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_MINUS OrElse i = xeFx_Type.xeFx_SUBTRACT Then
            If UBound(Param) = 1 Then
                Value = -Param(1).Value
            Else
                Value = Param(1).Value - Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_PRODUCT Then
            Value = Param(1).Value * Param(2).Value
        ElseIf i = xeFx_Type.xeFx_FDIV Then
            ' A zero divisor is reported as XErcDiv instead of giving an infinity or an exception.
            ' DIV and MOD apply the same check.
            If Param(2).Value = 0 Then
                erc = XErcDiv
            Else
                Value = Param(1).Value / Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_DIV Then
            If Param(2).Value = 0 Then
                erc = XErcDiv
            Else
                Value = Param(1).Value \ Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_MOD Then
            If Param(2).Value = 0 Then
                erc = XErcDiv
            Else
                Value = Param(1).Value Mod Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_RAISE Then
            ' Negative exponents and 0 ^ 0 are refused with XErcDiv, so 2 ^ -1 is an error and not
            ' 0.5.
            If Param(2).Value < 0 Or (Param(1).Value = 0 And Param(2).Value = 0) Then
                erc = XErcDiv
            Else
                Value = Param(1).Value ^ Param(2).Value
            End If
        ElseIf i = xeFx_Type.xeFx_NOT Then
            Value = Not Param(1).Value
        ElseIf i = xeFx_Type.xeFx_CONCAT OrElse i = xeFx_Type.xeFx_APPEND Then
            Value = Param(1).Value & Param(2).Value
        ElseIf i = xeFx_Type.xeFx_LIKE Then
            Value = Param(1).Value Like Param(2).Value
        ElseIf i = xeFx_Type.xeFx_IIF Then
            ' Both branches were already evaluated and pushed before IIF runs; the condition only
            ' picks one of them.
            If Param(2).Clase <> Param(3).Clase Then
                erc = XErcValue
            Else
                If Param(1).Value Then
                    Value = Param(2).Value
                Else
                    Value = Param(3).Value
                End If
                Clase = Param(2).Clase
            End If
        ElseIf i = xeFx_Type.xeFx_MID Then
            ' With two operands the rest of the text is taken from the start position. A start of
            ' 0 or less, or a negative length, gives an empty string instead of an error.
            ' MID('abcd', 2) gives 'bcd' and MID('abcd', 2, 2) gives 'bc'.
            If UBound(Param) = 2 Then
                If Param(2).Value <= 0 Then
                    Value = ""
                Else
                    Value = Mid(Param(1).Value, Param(2).Value)
                End If
            Else
                If Param(2).Value <= 0 Or Param(3).Value < 0 Then
                    Value = ""
                Else
                    Value = Mid(Param(1).Value, Param(2).Value, Param(3).Value)
                End If
            End If
        ElseIf i = xeFx_Type.xeFx_LEN Then
            Value = Len(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_UCASE Then
            Value = UCase(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_LCASE Then
            Value = LCase(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_INSTR Then
            Value = InStr(Param(1).Value, Param(2).Value)
        ElseIf i = xeFx_Type.xeFx_VAL Then
            Value = Val(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_STR Then
            Value = Str(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_TRIM Then
            Value = Trim(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_MIN Then
            If Param(1).Clase <> Param(2).Clase Then
                erc = XErcValue
            Else
                If Param(1).Value < Param(2).Value Then
                    Value = Param(1).Value
                Else
                    Value = Param(2).Value
                End If
                Clase = Param(1).Clase
            End If
        ElseIf i = xeFx_Type.xeFx_MAX Then
            If Param(1).Clase <> Param(2).Clase Then
                erc = XErcValue
            Else
                If Param(1).Value > Param(2).Value Then
                    Value = Param(1).Value
                Else
                    Value = Param(2).Value
                End If
                Clase = Param(1).Clase
            End If
        ElseIf i = xeFx_Type.xeFx_ABS Then
            Value = Math.Abs(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_SQRT Then
            If Param(1).Value < 0 Then
                erc = XErcNum
            Else
                Value = Math.Sqrt(Param(1).Value)
            End If
        ElseIf i = xeFx_Type.xeFx_LN Then
            If Param(1).Value <= 0 Then
                erc = XErcNum
            Else
                Value = Math.Log(Param(1).Value)
            End If
        ElseIf i = xeFx_Type.xeFx_EXP Then
            Value = Math.Exp(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_INT Then
            ' Int rounds toward minus infinity, so Int(-2.3) = -3.
            Value = Int(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_ROUND Then
            ' Halves round upward: 2.5 gives 3, and -2.5 gives Int(-2.0) = -2.
            Value = Int(Param(1).Value + 0.5)
        ElseIf i = xeFx_Type.xeFx_DATE2TEXT Then
            ' With no mask the default date mask is used, and a mask starting with 'hh' selects
            ' the time formatter instead. j only records whether the helper succeeded.
            If UBound(Param) = 1 Then
                j = -DateToText(Param(1).Value, s, "")
            Else
                If LCase(Left(Param(2).Value, 2)) = "hh" Then
                    j = -TimeToText(Param(1).Value, s, Param(2).Value)
                Else
                    j = -DateToText(Param(1).Value, s, Param(2).Value)
                End If
            End If
            If j Then
                Value = s
            Else
                erc = XErcValue
            End If
        ElseIf i = xeFx_Type.xeFx_TEXT2DATE Then
            If UBound(Param) = 1 Then
                ' The parser fills Value directly; empty text yields 0 and success.
                j = -DateFromText(Value, Param(1).Value, "")
            Else
                If LCase(Left(Param(2).Value, 2)) = "hh" Then
                    j = -TimeFromText(Value, Param(1).Value, Param(2).Value)
                Else
                    j = -DateFromText(Value, Param(1).Value, Param(2).Value)
                End If
            End If
            If Not j Then
                erc = XErcValue
            End If
        ElseIf i = xeFx_Type.xeFx_NUM2TEXT Then
            Value = MontoEscrito((Param(1).Value))
        ElseIf i = xeFx_Type.xeFx_VSUM Then
            ' Each vector item ends with vbLf and is read with XValDB, so '1,5' counts as 1.5.
            ' '1,5' & vbLf & '2' & vbLf sums to 3.5, and an empty vector sums to 0.
            Value = 0
            Do While Len(Param(1).Value) > 0
                Dim ix As Integer
                ix = InStr(Param(1).Value, vbLf)
                Value = Value + XValDB(Mid(Param(1).Value, 1, ix - 1))
                Param(1).Value = Mid(Param(1).Value, ix + 1)
            Loop
        ElseIf i = xeFx_Type.xeFx_VMAX Then
            ' Text with no vbLf is replaced by one empty item, so the result is '' for a string
            ' vector and 0 otherwise. String vectors compare as text and the others as numbers
            ' read by XValDB. On ties the later item is kept.
            If InStr(Param(1).Value, vbLf) = 0 Then
                Param(1).Value = vbLf
            End If
            If Param(1).Clase = (xeClass_Type.xeClass_String Or xeClass_Type.xeClass_BitVector) Then
                Value = Mid(Param(1).Value, 1, InStr(Param(1).Value, vbLf) - 1)
                Do While Len(Param(1).Value) > 0
                    Dim ix As Integer
                    ix = InStr(Param(1).Value, vbLf)
                    If Value <= Mid(Param(1).Value, 1, ix - 1) Then
                        Value = Mid(Param(1).Value, 1, ix - 1)
                    End If
                    Param(1).Value = Mid(Param(1).Value, ix + 1)
                Loop
            Else
                Value = XValDB(Mid(Param(1).Value, 1, InStr(Param(1).Value, vbLf) - 1))
                Do While Len(Param(1).Value) > 0
                    Dim ix As Integer
                    ix = InStr(Param(1).Value, vbLf)
                    If Value <= XValDB(Mid(Param(1).Value, 1, ix - 1)) Then
                        Value = XValDB(Mid(Param(1).Value, 1, ix - 1))
                    End If
                    Param(1).Value = Mid(Param(1).Value, ix + 1)
                Loop
            End If
            ' The result class drops the vector bit, matching the class FunctionValidate set at
            ' compile time.
            Clase = Param(1).Clase And ClassToScalar
        ElseIf i = xeFx_Type.xeFx_VMIN Then
            ' Works like VMAX with the comparison reversed, and ties also keep the later item.
            If InStr(Param(1).Value, vbLf) = 0 Then
                Param(1).Value = vbLf
            End If
            If Param(1).Clase = (xeClass_Type.xeClass_String Or xeClass_Type.xeClass_BitVector) Then
                Value = Mid(Param(1).Value, 1, InStr(Param(1).Value, vbLf) - 1)
                Do While Len(Param(1).Value) > 0
                    Dim ix As Integer
                    ix = InStr(Param(1).Value, vbLf)
                    If Value >= Mid(Param(1).Value, 1, ix - 1) Then
                        Value = Mid(Param(1).Value, 1, ix - 1)
                    End If
                    Param(1).Value = Mid(Param(1).Value, ix + 1)
                Loop
            Else
                Value = XValDB(Mid(Param(1).Value, 1, InStr(Param(1).Value, vbLf) - 1))
                Do While Len(Param(1).Value) > 0
                    Dim ix As Integer
                    ix = InStr(Param(1).Value, vbLf)
                    If Value >= XValDB(Mid(Param(1).Value, 1, ix - 1)) Then
                        Value = XValDB(Mid(Param(1).Value, 1, ix - 1))
                    End If
                    Param(1).Value = Mid(Param(1).Value, ix + 1)
                Loop
            End If
            Clase = Param(1).Clase And ClassToScalar
        ElseIf i = xeFx_Type.xeFx_VCOUNT Then
            ' Counts items by cutting after each vbLf, so 'a' & vbLf & 'b' & vbLf gives 2.
            Value = 0
            Do While Len(Param(1).Value) > 0
                Value = Value + 1
                Dim ix As Integer
                ix = InStr(Param(1).Value, vbLf)
                Param(1).Value = Mid(Param(1).Value, ix + 1)
            Loop
        ElseIf i = xeFx_Type.xeFx_VFIND Then
            ' Returns the 1-based position of the first item equal to the value, or 0 when none
            ' matches. The loop stops at the first match.
            Value = 0
            Dim q As Integer
            q = 0
            Do While Len(Param(2).Value) > 0 And Value = 0
                q = q + 1
                Dim ix As Integer
                ix = InStr(Param(2).Value, vbLf)
                If Param(1).Value = Mid(Param(2).Value, 1, ix - 1) Then
                    Value = q
                End If
                Param(2).Value = Mid(Param(2).Value, ix + 1)
            Loop
        ElseIf i = xeFx_Type.xeFx_VINDEX Then
            ' Walks to item number Param(2). If the vector runs out first, or counting never lands
            ' exactly on the index (as with 2.5), the result is empty, and XValDB turns that into
            ' 0 for non-string vectors. Index 2 of 'a', 'b', 'c' gives 'b', and index 4 gives ''.
            Value = ""
            Dim q As Integer
            q = 0
            Do While Len(Param(1).Value) > 0 And CDbl(q) < Param(2).Value
                q = q + 1
                Dim ix As Integer
                ix = InStr(Param(1).Value, vbLf)
                Value = Mid(Param(1).Value, 1, ix - 1)
                Param(1).Value = Mid(Param(1).Value, ix + 1)
            Loop
            If CDbl(q) <> Param(2).Value Then Value = ""
            If Not Param(1).Clase = (xeClass_Type.xeClass_String Or xeClass_Type.xeClass_BitVector) Then
                Value = XValDB(Value)
            End If
            Clase = Param(1).Clase And ClassToScalar
        ElseIf i = xeFx_Type.xeFx_PMT Then
            ' Payment per period for a present value: PV * r(1+r)^n / ((1+r)^n - 1). The rate must
            ' lie in (0, 100] and the number of periods must be above 0. For r = 0.1, n = 2 and PV
            ' = 1000: 1.21 gives 0.121 / 0.21 * 1000 = 576.19.
            If Param(1).Value <= 0 Or Param(1).Value > 100 Or Param(2).Value <= 0 Then
                erc = XErcNum
            Else
                Value = Param(3).Value * ((Param(1).Value * (1 + Param(1).Value) ^ Param(2).Value) / ((1 + Param(1).Value) ^ Param(2).Value - 1))
            End If
        ElseIf i = xeFx_Type.xeFx_PV Then
            ' Present value of n payments: P * (1/r - 1/(r(1+r)^n)). With r = 0.1, n = 2 and P =
            ' 576.19 this is 576.19 * (10 - 8.2645), about 1000, which undoes PMT. n = 0 is
            ' allowed and gives 0.
            If Param(1).Value <= 0 Or Param(1).Value > 100 Or Param(2).Value < 0 Then
                erc = XErcNum
            Else
                Value = Param(3).Value * (1 / Param(1).Value - 1 / (Param(1).Value * (1 + Param(1).Value) ^ Param(2).Value))
            End If
        ElseIf i = xeFx_Type.xeFx_FV Then
            ' Future value of n payments: P * ((1+r)^n/r - 1/r). With r = 0.1, n = 2 and P = 100
            ' it gives 100 * (12.1 - 10) = 210.
            If Param(1).Value <= 0 Or Param(1).Value > 100 Or Param(2).Value < 0 Then
                erc = XErcNum
            Else
                Value = Param(3).Value * ((1 + Param(1).Value) ^ Param(2).Value / Param(1).Value - 1 / Param(1).Value)
            End If
        ElseIf i = xeFx_Type.xeFx_DV Then
            Value = DV(Param(1).Value)
        ElseIf i = xeFx_Type.xeFx_FORMATDV Then
            ' Inserts '-' before the last character unless the text is empty or already contains a
            ' '-', so '123454' becomes '12345-4'.
            If Len(Param(1).Value) = 0 Or (InStr(Param(1).Value, "-") <> 0) Then
                Value = Param(1).Value
            Else
                Value = Left(Param(1).Value, Len(Param(1).Value) - 1) & "-" & Mid(Param(1).Value, Len(Param(1).Value))
            End If
        ElseIf i = xeFx_Type.xeFx_ISDV Then
            ' Splits off the check character after the '-', or the last character when there is no
            ' '-', and compares it upper-cased with the DV of the digits before it. '12-4' and
            ' '124' both split into '12' and '4', and DV(12) is '4', so both are true.
            If Len(Param(1).Value) = 0 Then
                Value = False
            Else
                Dim ix As Integer
                ix = InStr(Param(1).Value, "-")
                If ix = 0 Then
                    ix = Len(Param(1).Value) - 1
                    s = Left(Param(1).Value, ix)
                Else
                    s = Left(Param(1).Value, ix - 1)
                End If
                Value = IsNumeric(s) And (DV(Val(s)) = UCase(Mid(Param(1).Value, ix + 1)))
            End If


        Else    'Custom Function
            ' erc is preset to XErcCustom, so a failed custom function is reported when there is
            ' no handler or the handler never clears erc.
            erc = XErcCustom
            Dim sparam(UBound(Param)) As Object
            Dim it As Integer
            For it = 1 To UBound(Param)
                sparam(it) = Param(it).Value
            Next it
            RaiseEvent CustomEval(FHandle, sparam, Value, Clase, erc, Msg)
            If erc = 0 Then
                ' Coerces the value to the class the handler left in Clase. Numeric keeps dates as
                ' they are and turns numeric text into Double. Boolean follows the same rule as
                ' variables. Vector classes need a String value, and Variant is rejected.
                Select Case Clase
                    Case xeClass_Type.xeClass_String
                        Value = CStr(Value)
                    Case xeClass_Type.xeClass_Numeric
                        If Not IsDate(Value) Then
                            If IsNumeric(Value) Then
                                Value = CDbl(Value)
                            Else
                                erc = XErcValue
                            End If
                        End If
                    Case xeClass_Type.xeClass_Boolean
                        If IsNumeric(Value) Then
                            Value = (CInt(Value) <> 0)
                        Else
                            Value = Not (UCase(Value) = "FALSE")
                        End If

                    Case Else
                        Select Case Clase And ClassToScalar
                            Case xeClass_Type.xeClass_Numeric, xeClass_Type.xeClass_String, xeClass_Type.xeClass_Boolean
                                If Not VarType(Value) = VariantType.String Then
                                    erc = XErcValue
                                End If
                            Case Else
                                erc = XErcValue
                        End Select
                End Select
            End If
        End If

        ' Final step for every branch: booleans become -1 or 0.
        If VarType(Value) = VariantType.Boolean Then
            If Value Then
                Value = -1
            Else
                Value = 0
            End If
        End If
    End Sub
#End Region

#Region "FunctionLoad"
    ''' <summary>
    ''' Registers the built-ins with their xeFx_Type codes as handles. Levels run from 1 (^,
    ''' tightest) through 2 (unary -), 3 (* and /), 4 (DIV), 5 (MOD), 6 (+ and -), 7 (&amp;), 8
    ''' (comparisons and LIKE), 9 (NOT) and 10 (AND) to 11 (OR, loosest). So 'a = b AND c = d' does
    ''' both comparisons before the AND.
    ''' </summary>
    Public Sub FunctionLoad()
        '---- Operadores ---- Lógica
        LoadOperator("NOT", "b", "b", 9, "Lógica;Not ( Expr );Negación lógica. Ej: Not (a>3)", xeFx_Type.xeFx_NOT)
        LoadOperator("AND", "b", "bb", 10, "Lógica;Expr And Expr;And lógico. Ej: a>3 and a<5", xeFx_Type.xeFx_AND)
        LoadOperator("OR", "b", "bb", 11, "Lógica;Expr Or Expr;Or lógico. Ej: a<3 or a>5", xeFx_Type.xeFx_OR)
        LoadOperator("=", "b", "vv", 8, "Lógica;Expr = Expr;Comparación lógica de igualdad", xeFx_Type.xeFx_EQ)
        LoadOperator("<>", "b", "vv", 8, "Lógica;Expr <> Expr;Comparación lógica de distinto", xeFx_Type.xeFx_NE)
        LoadOperator(">", "b", "vv", 8, "Lógica;Expr > Expr;Comparación lógica de mayor", xeFx_Type.xeFx_GT)
        LoadOperator(">=", "b", "vv", 8, "Lógica;Expr >= Expr;Comparación lógica de mayor o igual", xeFx_Type.xeFx_GE)
        LoadOperator("<", "b", "vv", 8, "Lógica;Expr < Expr;Comparación lógica de menor", xeFx_Type.xeFx_LT)
        LoadOperator("<=", "b", "vv", 8, "Lógica;Expr <= Expr;Comparación lógica de menor o igual", xeFx_Type.xeFx_LE)
        '---- Operadores ---- Matemática
        LoadOperator("-", "n", "n", 2, "Matemática;-Valor;Inverso aditivo. Ej: -3", xeFx_Type.xeFx_MINUS)
        LoadOperator("+", "n", "nn", 6, "Matemática;Valor + Valor;Suma de numéricos", xeFx_Type.xeFx_ADD)
        ' This second '-' is the binary form. Its Add collides with the unary entry above, and
        ' LoadOperator links the two through IdxUAlias.
        LoadOperator("-", "n", "nn", 6, "Matemática;Valor - Valor;Resta de numéricos", xeFx_Type.xeFx_SUBTRACT)
        LoadOperator("*", "n", "nn", 3, "Matemática;Valor * Valor;Multiplicación de numéricos", xeFx_Type.xeFx_PRODUCT)
        LoadOperator("/", "n", "nn", 3, "Matemática;Valor / Valor;División de reales", xeFx_Type.xeFx_FDIV)
        LoadOperator("DIV", "n", "nn", 4, "Matemática;Valor DIV Valor;División de enteros", xeFx_Type.xeFx_DIV)
        LoadOperator("MOD", "n", "nn", 5, "Matemática;Valor MOD Valor;Módulo de enteros", xeFx_Type.xeFx_MOD)
        LoadOperator("^", "n", "nn", 1, "Matemática;Valor ^ Valor;Exponenciación", xeFx_Type.xeFx_RAISE)
        LoadFunction("ABS", "n", "n", 1, "Matemática;Abs(Valor);Valor absoluto", xeFx_Type.xeFx_ABS)
        LoadFunction("SQRT", "n", "n", 1, "Matemática;Sqrt(Valor);Raíz cuadrada", xeFx_Type.xeFx_SQRT)
        LoadFunction("LN", "n", "n", 1, "Matemática;LN Valor;Logaritmo natural", xeFx_Type.xeFx_LN)
        LoadFunction("EXP", "n", "n", 1, "Matemática;Exp(Valor);Exponente", xeFx_Type.xeFx_EXP)
        LoadFunction("INT", "n", "n", 1, "Matemática;Int(Valor);Valor entero", xeFx_Type.xeFx_INT)
        LoadFunction("ROUND", "n", "n", 1, "Matemática;Round(Valor);Redondeo a cero decimales", xeFx_Type.xeFx_ROUND)
        '---- Operadores ---- Texto
        LoadOperator("&", "c", "cc", 7, "Texto;Texto & Texto;Concatenación de caracteres", xeFx_Type.xeFx_CONCAT)
        ' LIKE shares level 8 with the comparisons, so in 'a & b LIKE c' the concatenation happens
        ' first.
        LoadOperator("LIKE", "b", "cc", 8, "Texto;Texto Like Texto;Comparación por comodínes", xeFx_Type.xeFx_LIKE)
        LoadFunction("MID", "c", "cnn", 2, "Texto;Mid(Texto,Inicio,Largo);Subcadena de caracteres. MID(string, inicio, largo)", xeFx_Type.xeFx_MID)
        LoadFunction("APPEND", "c", "cc", 2, "Texto;Append(Texto,Texto);Concatenación de caracteres", xeFx_Type.xeFx_APPEND)
        LoadFunction("LEN", "n", "c", 1, "Texto;Len(Texto);Largo de cadena de caracteres", xeFx_Type.xeFx_LEN)
        LoadFunction("UCASE", "c", "c", 1, "Texto;UCase(Texto);Convierte a mayúsculas los caracteres", xeFx_Type.xeFx_UCASE)
        LoadFunction("LCASE", "c", "c", 1, "Texto;LCase(Texto);Convierte a minúsculas los caracteres", xeFx_Type.xeFx_LCASE)
        LoadFunction("INSTR", "n", "cc", 2, "Texto;InStr(Texto,Texto);Posición de un string en otro. INSTR(StringTotal, StringPatron)", xeFx_Type.xeFx_INSTR)
        LoadFunction("VAL", "n", "c", 1, "Texto;Val(Texto);Valor numérico de un string", xeFx_Type.xeFx_VAL)
        LoadFunction("STR", "c", "n", 1, "Texto;Str(Valor);Valor string de un número", xeFx_Type.xeFx_STR)
        LoadFunction("TRIM", "c", "c", 1, "Texto;Trim(Texto);Elimina blancos en extremos de un string", xeFx_Type.xeFx_TRIM)
        LoadFunction("NUM2TEXT", "c", "n", 1, "Texto;Num2Text(Valor);Número a palabras o monto escrito", xeFx_Type.xeFx_NUM2TEXT)
        '---- Funciones ---- general
        LoadFunction("MIN", "v", "vv", 2, "General;Min(Valor,Valor);Menor valor", xeFx_Type.xeFx_MIN)
        LoadFunction("MAX", "v", "vv", 2, "General;Max(Valor,Valor);Mayor valor", xeFx_Type.xeFx_MAX)
        LoadFunction("DV", "c", "n", 1, "General;DV(rut);Dígito verificador módulo 11 de un número", xeFx_Type.xeFx_DV)
        LoadFunction("FORMATDV", "c", "c", 1, "General;FormatDV(Rut);Formato dígito verificador (nnnnnn-x)", xeFx_Type.xeFx_FORMATDV)
        LoadFunction("ISDV", "b", "c", 1, "General;IsDV(Rut);Verifica si dato tiene dígito verificador módulo 11 válido en última posición", xeFx_Type.xeFx_ISDV)
        LoadFunction("IIF", "v", "bvv", 3, "General;IIF(Condición, ValorSiVerdadero, ValorSiFalso);If lógico. IIF(condición, ValorSiVerdadero, ValorSiFalso)", xeFx_Type.xeFx_IIF)
        '---- Funciones fecha 
        LoadFunction("DATE2TEXT", "c", "nc", 1, "Fecha;Date2Text(TextFecha, [Mask]);Fecha a texto. DATE2TEXT(fecha, [Mask]). Mask puede ser 'dd-mmm-aa', 'dd/mm/aaaa', etc", xeFx_Type.xeFx_DATE2TEXT)
        LoadFunction("TEXT2DATE", "n", "cc", 1, "Fecha;Text2Date(Fecha, [Mask]);Texto a fecha. TEXT2DATE(fecha, [Mask]). Mask puede ser 'dd-mmm-aa', 'dd/mm/aaaa', etc", xeFx_Type.xeFx_TEXT2DATE)
        '---- Vectores --------------
        LoadFunction("VSUM", "n", "N", 1, "Vectores;VSum(Columna);Suma Vertical. Suma una columna de una tabla", xeFx_Type.xeFx_VSUM)
        LoadFunction("VMAX", "v", "V", 1, "Vectores;VMax(Columna);Máximo Vertical. Obtiene el valor máximo de una columna de una tabla", xeFx_Type.xeFx_VMAX)
        LoadFunction("VMIN", "v", "V", 1, "Vectores;VMin(Columna);Mínimo Vertical. Obtiene el valor mínimo de una columna de una tabla", xeFx_Type.xeFx_VMIN)
        LoadFunction("VCOUNT", "n", "V", 1, "Vectores;VCount(Columna);Contador Vertical. Obtiene la cantidad de filas de una columna de una tabla", xeFx_Type.xeFx_VCOUNT)
        LoadFunction("VFIND", "n", "vV", 2, "Vectores;VFind(valor, Columna);Búsqueda Vertical. Obtiene la posición de un valor en un vector", xeFx_Type.xeFx_VFIND)
        LoadFunction("VINDEX", "v", "Vn", 2, "Vectores;VIndex(Columna, indice);Indice Vertical. Obtiene el valor de un vector subindicado", xeFx_Type.xeFx_VINDEX)
        '---- Financieras -----------
        LoadFunction("PMT", "n", "nnn", 3, "Financieras;PMT(FactorInteres, NroPeriodos, ValorPresente);Valor Cuota para anualidad. PMT(FactorInteres, NroPeriodos, ValorPresente)", xeFx_Type.xeFx_PMT)
        LoadFunction("PV", "n", "nnn", 3, "Financieras;PV(FactorInteres, NroPeriodos, ValorCuota);Valor presente de una anualidad. PV(FactorInteres, NroPeriodos, ValorCuota)", xeFx_Type.xeFx_PV)
        LoadFunction("FV", "n", "nnn", 3, "Financieras;FV(FactorInteres, NroPeriodos, ValorCuota);Valor futuro de una anualidad. FV(FactorInteres, NroPeriodos, ValorCuota)", xeFx_Type.xeFx_FV)
    End Sub


    ''' <summary>
    ''' Reads a number that may use ',' as its decimal mark. Only the first comma becomes '.', and
    ''' Val stops at anything else, so '1,5' gives 1.5 and '' gives 0.
    ''' </summary>
    Private Function XValDB(ByVal FromValue As String) As Double
        XValDB = Val(Replace(FromValue, ",", ".", 1, 1))
    End Function

#End Region

#Region "DV"
    ''' <summary>
    ''' Computes a check character by modulus 11. The number is padded to 10 digits and each digit
    ''' is multiplied by the weight at the same position in the weight string. Then 11 - (sum Mod
    ''' 11) gives the result, with 10 written as 'K' and 11 as '0'. For 12, the last two digits 1
    ''' and 2 have weights 3 and 2, the sum is 7, and 11 - 7 gives '4'.
    ''' </summary>
    Public Function DV(ByVal pRut As Long) As String
        Dim iSuma As Integer
        Dim iMult As Integer
        Dim i As Integer
        Dim RUT As String

        RUT = Format(pRut, "0000000000")

        iSuma = 0
        For i = 1 To 10
            iSuma = iSuma + (Val(Mid(RUT, i, 1)) * Val(Mid("5432765432", i, 1)))
        Next i

        iMult = 11 - (iSuma Mod 11)

        If iMult = 10 Then
            DV = "K"
        ElseIf iMult = 11 Then
            DV = "0"
        Else
            DV = Format(iMult)
        End If

    End Function
#End Region

#Region "DateToText"
    ''' <summary>
    ''' One run of a date mask: its letter (D for day, M for month, A for year), its 1-based start,
    ''' its length, and the value of that part while parsing.
    ''' </summary>
    Private Structure DateTab_Type
        Dim [Type] As String
        Dim Pos As Integer
        Dim len As Integer
        Dim Value As Object
    End Structure


    ''' <summary>
    ''' Writes a date into a copy of Mask. Each run of D, M or A letters is replaced with the day,
    ''' month or year, and other characters stay as written in their original case. IdxDate 0 gives
    ''' '' and success. Day and year are zero-padded to the run length, and the year keeps its last
    ''' digits. A month run of 2 gives digits, 3 gives a Spanish abbreviation, and a longer run
    ''' gives the full name, which changes the text length.
    ''' </summary>
    Public Function DateToText(ByVal IdxDate As Object, ByRef Text As String, ByVal Mask As String) As Boolean
        Dim IdxD As Integer, IdxM As Integer, IdxA As Integer
        Const lgDMA As Integer = 3
        Dim DateTab(lgDMA) As DateTab_Type
        Dim iT As Integer
        Dim i As Integer
        Dim sTipo As String = ""
        Dim sType As String
        DateToText = False

        Text = ""
        If IdxDate = 0 Then
            Text = ""
            DateToText = True
            Exit Function
        End If

        If Len(Mask) = 0 Then
            Mask = "DD-MM-AA"
        End If
        Dim xMask As String
        xMask = Mask
        Mask = UCase(Mask)

        iT = 0
        sTipo = ""
        sType = ""
        ' A run starts only where a D, M or A letter is doubled and that letter has no run yet;
        ' single letters and later repeats stay literal. 'DD/MM/AAAA' yields D at 1 with length 2,
        ' M at 4 with length 2, and A at 7 with length 4.
        For i = 1 To Len(Mask)
            If Mid(Mask, i, 1) = sTipo Then
                DateTab(iT).len = DateTab(iT).len + 1
            ElseIf InStr("DMA", Mid(Mask, i, 1)) > 0 And Mid(Mask, i, 1) = Mid(Mask, i + 1, 1) And InStr(sType, Mid(Mask, i, 1)) = 0 Then
                If iT >= lgDMA Then Exit For
                iT = iT + 1
                sTipo = Mid(Mask, i, 1)
                DateTab(iT).Type = sTipo
                DateTab(iT).Pos = i
                DateTab(iT).len = 1
                sType = sType & sTipo
            Else
                sTipo = ""
            End If
        Next i

        For iT = 1 To lgDMA
            Select Case DateTab(iT).Type
                Case "D"
                    IdxD = iT
                Case "M"
                    IdxM = iT
                Case "A"
                    IdxA = iT
            End Select
        Next iT

        ' All three runs are required; if one is missing the function returns False.
        If IdxD = 0 Or IdxM = 0 Or IdxA = 0 Then Exit Function
        ' Values outside this range are refused before CDate is applied.
        If IdxDate < -657434 Or IdxDate > 2958465 Then Exit Function

        Text = xMask

        Mid(Text, DateTab(IdxD).Pos, DateTab(IdxD).len) = Format(Day(CDate(IdxDate)), StrDup(DateTab(IdxD).len, "0"))
        ' An 'AA' run keeps the last two of the four year digits.
        DateTab(IdxA).Value = Val(Right(Format(Year(CDate(IdxDate)), "0000"), DateTab(IdxA).len))
        Mid(Text, DateTab(IdxA).Pos, DateTab(IdxA).len) = Format(DateTab(IdxA).Value, StrDup(DateTab(IdxA).len, "0"))
        Select Case DateTab(IdxM).len
            Case 2
                Mid(Text, DateTab(IdxM).Pos, 2) = Format(Month(CDate(IdxDate)), "00")
            Case 3
                Mid(Text, DateTab(IdxM).Pos, 3) = Mid("ENEFEBMARABRMAYJUNJULAGOSEPOCTNOVDIC", Month(CDate(IdxDate)) * 3 - 2, 3)
            Case Else
                Text = Left(Text, DateTab(IdxM).Pos - 1) & Trim(Mid("Enero     Febrero   Marzo     Abril     Mayo      Junio     Julio     Agosto    SeptiembreOctubre   Noviembre Diciembre ", Month(CDate(IdxDate)) * 10 - 9, 10)) & Mid(Text, DateTab(IdxM).Pos + DateTab(IdxM).len)
        End Select
        DateToText = True

    End Function

    ''' <summary>
    ''' Parses a time into idxTime with TimeValue. The mask must be 'hh', 'hh:mm' or 'hh:mm:ss' in
    ''' any letter case, and defaults to 'hh:mm:ss'. Empty text gives 0 and success, and any parse
    ''' error returns False with idxTime set to 0.
    ''' </summary>
    Public Function TimeFromText(ByRef idxTime As Object, ByVal Text As String, ByVal Mask As String) As Boolean
        If Len(Text) = 0 Then
            idxTime = 0
            Return True
        End If

        TimeFromText = False
        idxTime = 0
        If Len(Mask) = 0 Then Mask = "hh:mm:ss"
        Mask = LCase(Mask)
        If Not Mask = "hh" And Not Mask = "hh:mm" And Not Mask = "hh:mm:ss" Then Exit Function

        On Error GoTo ProcError
        ' A bare hour of one or two digits gets ':00' appended so TimeValue accepts it: '9'
        ' becomes '9:00'.
        If Len(Text) <= 2 And IsNumeric(Text) Then
            Text = Text & ":00"
        End If

        ' Text longer than the mask is parsed, reformatted to the mask to drop the extra parts,
        ' and parsed again. Output in 'hh' form gets ':00' for the same reason as above.
        If Len(Text) <= Len(Mask) Then
            idxTime = TimeValue(Text)
        Else
            Text = Format(TimeValue(Text), Mask)
            If Len(Text) = 2 Then
                Text = Text & ":00"
            End If
            idxTime = TimeValue(Text)
        End If

        Return True

ProcError:
        idxTime = 0

    End Function

    ''' <summary>
    ''' Formats a time with one of the three masks. 0 gives '' and success, and a formatting error
    ''' gives False.
    ''' </summary>
    Public Function TimeToText(ByVal IdxDate As Object, ByRef Text As String, ByVal Mask As String) As Boolean
        If IdxDate = 0 Then
            Text = ""
            Return True
        End If

        Text = ""
        TimeToText = False
        If Len(Mask) = 0 Then Mask = "hh:mm:ss"
        Mask = LCase(Mask)
        If Not Mask = "hh" And Not Mask = "hh:mm" And Not Mask = "hh:mm:ss" Then Exit Function

        On Error Resume Next
        Err.Number = 0
        Text = Format(IdxDate, Mask)
        TimeToText = (Err.Number = 0)

    End Function

    ''' <summary>
    ''' Parses text into a date using the D, M and A runs of Mask (default 'DD-MM-AA'). It returns
    ''' True with IdxDate set, or False with IdxDate 0, and empty text gives 0 and success. Accepted
    ''' forms are '+n' or '-n' for today plus n days, parts separated by '/', '-' or '.', and
    ''' unseparated text cut up by the mask's run lengths. The parts are taken in mask order and
    ''' then range-checked.
    ''' </summary>
    Public Function DateFromText(ByRef IdxDate As Object, ByVal Text As String, ByVal Mask As String) As Boolean
        If Len(Text) = 0 Then
            IdxDate = 0
            Return True
        End If

        DateFromText = False

        IdxDate = 0

        Text = UCase(Text)

        Dim DateTab(3) As DateTab_Type

        Mask = UCase(Mask)

        If Len(Mask) = 0 Then
            Mask = "DD-MM-AA"
        End If

        Dim IdxD As Integer, IdxM As Integer, IdxA As Integer
        Dim sTipo As String = ""
        Dim Value As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        j = 0
        Value = ""
        sTipo = ""
        For i = 1 To Len(Mask)
            If Mid(Mask, i, 1) = Value Then
                DateTab(j).len = DateTab(j).len + 1
            ElseIf InStr("DMA", Mid(Mask, i, 1)) > 0 And Mid(Mask, i, 1) = Mid(Mask, i + 1, 1) And InStr(sTipo, Mid(Mask, i, 1)) = 0 Then
                If j >= 3 Then Exit For
                j = j + 1
                Value = Mid(Mask, i, 1)
                DateTab(j).Type = Value
                DateTab(j).Pos = i
                DateTab(j).len = 1
                sTipo = sTipo & Value
            Else
                Value = ""
            End If
        Next i

        For j = 1 To 3
            Select Case DateTab(j).Type
                Case "D"
                    IdxD = j
                Case "M"
                    IdxM = j
                Case "A"
                    IdxA = j
            End Select
        Next j

        If IdxD = 0 Or IdxM = 0 Or IdxA = 0 Then
            GoTo ProcError
        End If

        ' English month abbreviations that differ from the Spanish ones in the table below are
        ' rewritten; only the first occurrence of each is replaced.
        If InStr(Text, "JAN") > 0 Then
            Mid(Text, InStr(Text, "JAN"), 3) = "ENE"
        End If

        If InStr(Text, "APR") > 0 Then
            Mid(Text, InStr(Text, "APR"), 3) = "ABR"
        End If

        If InStr(Text, "AUG") > 0 Then
            Mid(Text, InStr(Text, "AUG"), 3) = "AGO"
        End If

        If InStr(Text, "DEC") > 0 Then
            Mid(Text, InStr(Text, "DEC"), 3) = "DIC"
        End If

        '--- Reconocer formatos estructurados 
        i = InStr(Text, " ")
        ' A space after the sixth character ends the date part, which drops a trailing time.
        If i > 6 Then Text = Left(Text, i - 1)

        ' '+3' or '-3' means that many days from today, for offsets strictly between -1000 and
        ' 1000.
        If (Left(Text, 1) = "+" Or Left(Text, 1) = "-") And (Val(Text) > -1000 And Val(Text) < 1000) Then  'Rescatar ++D para Hoy +D 
            DateTab(IdxD).Value = Day(Now.AddDays(Val(Text)))
            DateTab(IdxM).Value = Month(Now.AddDays(Val(Text)))
            DateTab(IdxA).Value = Year(Now.AddDays(Val(Text)))
        Else
            Dim xSeparator As String
            If InStr(Text, "/") > 0 Then
                xSeparator = "/"
            ElseIf InStr(Text, "-") > 0 Then
                xSeparator = "-"
            ElseIf InStr(Text, ".") > 0 Then
                xSeparator = "."
            Else
                ' Without a separator, the month run's length is guessed from the text: 2 if a
                ' digit sits at the month's position, 3 if a letter does. '-' separators are then
                ' inserted after the first two runs, and the mask length is restored. With
                ' 'DDMMMAAAA' the month starts at position 3, so a letter there means a
                ' three-character month.
                k = DateTab(IdxM).len
                'Buscar el largo de las posiciones que están antes del mes 
                i = 1
                For j = 1 To IdxM - 1
                    i = i + DateTab(j).len
                Next j
                If i <= Len(Text) Then
                    If IsNumeric(Mid(Text, i, 1)) Then
                        DateTab(IdxM).len = 2
                    Else
                        DateTab(IdxM).len = 3
                    End If
                End If

                If Len(Text) < DateTab(1).len + DateTab(2).len + 1 Then GoTo ProcError
                xSeparator = "-"
                Text = Mid(Text, 1, DateTab(1).len) & "-" & Mid(Text, DateTab(1).len + 1, DateTab(2).len) & "-" & Mid(Text, DateTab(1).len + DateTab(2).len + 1)
                DateTab(IdxM).len = k
            End If
            'Extraer partes fecha separada por caracteres separadores (como / - .)
            j = 0
            i = InStr(Text, xSeparator)
            k = 1
            ' Takes at most three parts. The separator appended to Text lets the last part end
            ' where the text ends.
            While i > 0 And j < 3
                j = j + 1
                DateTab(j).Value = Mid(Text, k, i - k)
                k = i + 1
                i = InStr(k, Text & xSeparator, xSeparator)
            End While
        End If

        '=== RECONOCER FECHAS CONVENCIONALES 28/05/99 28-5-1999 29.FEB.2000
        j = 0

        ' A year below 100 written with fewer than 4 digits gets the current century added, and
        ' the result must lie in 100..9999. From here on, j is the failure flag.
        If IsNumeric(DateTab(IdxA).Value) Then
            i = Len(DateTab(IdxA).Value)
            DateTab(IdxA).Value = Val(DateTab(IdxA).Value)
            If ((DateTab(IdxA).Value < 100 And DateTab(IdxA).Value >= 0) And i < 4) Then
                DateTab(IdxA).Value = DateTab(IdxA).Value + Year(Now) \ 100 * 100
            End If
            j = (DateTab(IdxA).Value < 100) Or (DateTab(IdxA).Value > 9999)
        Else
            j = -1
        End If

        If Not j Then  'Check the month
            ' The month must be a number from 1 to 12 or a three-letter abbreviation from the
            ' table; any other length fails.
            If IsNumeric(DateTab(IdxM).Value) Then
                DateTab(IdxM).Value = Val(DateTab(IdxM).Value)
                j = (DateTab(IdxM).Value < 1) Or (DateTab(IdxM).Value > 12)
            ElseIf Len(DateTab(IdxM).Value) <> 3 Then
                j = -1
            Else
                DateTab(IdxM).Value = UCase(DateTab(IdxM).Value)
                j = -1
                For i = 1 To 12
                    If Mid("ENEFEBMARABRMAYJUNJULAGOSEPOCTNOVDIC", i * 3 - 2, 3) = DateTab(IdxM).Value Then
                        DateTab(IdxM).Value = i
                        j = 0
                    End If
                Next i
            End If

        End If

        If Not j Then  'Check Day
            If IsNumeric(DateTab(IdxD).Value) Then
                DateTab(IdxD).Value = Val(DateTab(IdxD).Value)
                ' DateSerial with day 0 of the next month gives the last day of this month, so the
                ' day limit follows the month length and leap years.
                j = (DateTab(IdxD).Value < 1) Or (DateTab(IdxD).Value > Day(DateSerial(CInt(DateTab(IdxA).Value), DateTab(IdxM).Value + 1, 0)))
            Else
                j = -1
            End If
        End If

        If j Then
            GoTo ProcError
        End If

        IdxDate = DateSerial(DateTab(IdxA).Value, DateTab(IdxM).Value, DateTab(IdxD).Value)
        DateFromText = True

ProcError:
    End Function
#End Region

#Region "MontoEscrito"
    ''' <summary>
    ''' Writes a non-negative whole amount in Spanish words, one three-digit group at a time from
    ''' the right. Group 0 is plain, groups 1 and 3 add 'mil', and group 2 adds 'millón' or
    ''' 'millones'. A nonzero group beyond those replaces the text with asterisks. Negative amounts
    ''' return Nothing and 0 returns ''. For 2015, group '015' gives 'quince' and group '2' gives
    ''' 'dos mil', so the result is 'dos mil quince'.
    ''' </summary>
    Public Function MontoEscrito(ByVal Monto As Long) As String
        'Permite escribir montos<1.000.000.000.000
        Static Unidad(20) As String
        Static Decena(10) As String
        Static Centena(10) As String
        Dim ICen As Integer
        Dim xCen As Integer, xDec As Integer, xUni As Integer
        Dim iMil As Integer
        Dim w As String, Resto As String
        Static Inicializado As Boolean

        If Monto < 0 Then Exit Function
        ' The word tables are Static and are filled only on the first call.
        If Not Inicializado Then
            Unidad(1) = "un"
            Decena(1) = "diez"
            Centena(1) = "cien"
            Unidad(2) = "dos"
            Decena(2) = "veinte"
            Centena(2) = "doscientos"
            Unidad(3) = "tres"
            Decena(3) = "treinta"
            Centena(3) = "trescientos"
            Unidad(4) = "cuatro"
            Decena(4) = "cuarenta"
            Centena(4) = "cuatrocientos"
            Unidad(5) = "cinco"
            Decena(5) = "cincuenta"
            Centena(5) = "quinientos"
            Unidad(6) = "seis"
            Decena(6) = "sesenta"
            Centena(6) = "seiscientos"
            Unidad(7) = "siete"
            Decena(7) = "setenta"
            Centena(7) = "setecientos"
            Unidad(8) = "ocho"
            Decena(8) = "ochenta"
            Centena(8) = "ochocientos"
            Unidad(9) = "nueve"
            Decena(9) = "noventa"
            Centena(9) = "novecientos"
            Unidad(10) = "diez"
            Unidad(15) = "quince"
            Unidad(11) = "once"
            Unidad(16) = "dieciseis"
            Unidad(12) = "doce"
            Unidad(17) = "diecisiete"
            Unidad(13) = "trece"
            Unidad(18) = "dieciocho"
            Unidad(14) = "catorce"
            Unidad(19) = "diecinueve"
            Inicializado = True
        End If

        ' Format with an empty format string gives the plain digits, such as '2015'.
        Resto = Format(Monto, "")
        iMil = 0
        While Len(Resto)
            ICen = Val(Right(Resto, 3))
            xCen = ICen \ 100
            xDec = ICen Mod 100
            xUni = ICen Mod 10
            w = ""
            ' 'cien' is used alone and 'ciento' before tens or units: 100 gives 'cien' and 101
            ' gives 'ciento un'.
            If xCen = 1 And xDec <> 0 Then
                w = "ciento "
            ElseIf xCen <> 0 Then
                w = Centena(xCen) & " "
            End If
            ' 1 to 19 come straight from Unidad. 20 to 99 use the tens word plus 'y' and the unit,
            ' so 21 gives 'veinte y un'.
            If xDec > 0 And xDec < 20 Then
                w = w & Unidad(xDec) & " "
            ElseIf xDec <> 0 Then
                w = w & Decena(Int(xDec / 10)) & " "
                If xUni <> 0 Then
                    w = w & "y " & Unidad(xUni) & " "
                End If
            End If

            If ICen > 0 Then
                Select Case iMil
                    Case 0
                        MontoEscrito = w & MontoEscrito
                    Case 1, 3
                        MontoEscrito = w & "mil " & MontoEscrito
                    Case 2
                        ' ICen = 1 means the millions group is exactly one, which gives 'un
                        ' millón'.
                        If ICen = 1 Then
                            MontoEscrito = w & "millón " & MontoEscrito
                        Else
                            MontoEscrito = w & "millones " & MontoEscrito
                        End If
                    Case Else
                        MontoEscrito = "***************"
                End Select
            End If
            If Len(Resto) < 3 Then
                Resto = ""
            Else
                Resto = Left(Resto, Len(Resto) - 3)
            End If
            iMil = iMil + 1
        End While

        MontoEscrito = RTrim(MontoEscrito)

    End Function
#End Region

#Region "Eliminar Ceros"
    ''' <summary>
    ''' Removes every zero byte, keeps the other bytes in order, and replaces the caller's array.
    ''' 'a+' in UTF-16 is a, 0, +, 0 and becomes a, +.
    ''' </summary>
    Private Sub EliminarCeros(ByRef Bytes() As Byte)
        Dim x(UBound(Bytes)) As Byte
        Dim iOut As Integer
        Dim iIn As Integer
        iOut = 0
        For iIn = 0 To UBound(Bytes)
            If Bytes(iIn) <> 0 Then
                x(iOut) = Bytes(iIn)
                iOut = iOut + 1
            End If
        Next iIn
        ' Empty or all-zero input gives an empty array.
        ReDim Preserve x(iOut - 1)
        Bytes = x
    End Sub
#End Region

End Class
End Namespace
