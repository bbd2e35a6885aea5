''' <summary>
''' Shared state and helpers for the program: the connections, the credentials and the program
''' folder live in module-level globals. The helpers run a query and split its delimited result into
''' an array, convert values to and from SQL text, parse a connection string into the globals, and
''' load or select combo box entries. Call_ConsF8 needs conODBC to be set first. It returns a
''' 1-based array with the count in slot 0, which is the layout ListBox_Load expects. Vb2Sql and
''' Sql2Vb both use 01/01/1900 as the marker for an empty date.
''' </summary>
Module Module1


    Public conODBC As RDO.rdoConnection
    Public segODBC As RDO.rdoConnection
    Public oConexion As New System.Data.SqlClient.SqlConnection
    Public oConexionSeg As New System.Data.SqlClient.SqlConnection
    Public MyAudit As New Flex32.Security

    ''' <summary>
    ''' StrServer through StrDB are set by ConstruyeConexNet. StrUsrFlex and StrPwdFlex are copied
    ''' from the user and password only while they are still empty, so earlier values win.
    ''' </summary>
    Public StrServer As String
    Public StrUid As String
    Public StrPwd As String
    Public StrUsrFlex As String
    Public StrPwdFlex As String
    Public StrDB As String

    Public StrVersSistema As String
    Public StrVersAplicacion As String
    Public StrAplicacion As String
    Public StrAplicacionExe As String
    Public HelpContextID As String
    Public HelpFile As String

    ''' <summary>
    ''' Folder of the running assembly. Call_ConsF8 joins it with the file name, so the query file
    ''' is looked up beside the program whatever the working directory is.
    ''' </summary>
    Public dirActual As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

    ''' <summary>
    ''' Runs a query through FlexQuery and splits its text result on "#" into VParam, 1-based, with
    ''' the count in VParam(0). It returns True on success. When the result is blank it returns
    ''' False and leaves VParam untouched.
    ''' </summary>
    Public Function Call_ConsF8(ByVal IdConsulta As String, ByVal Archivo As String, ByVal Param As String, ByRef VParam() As String) As Boolean

        Dim FlexQuery As New Evtazo.FlexQuery
        Dim i As Integer
        Dim PosDP As Integer
        Dim Total As Integer

        Dim Resultado

        Dim Delimit As String
        Delimit = "#"
        FlexQuery.Conexion = conODBC
        ' The request is packed as the id, "@", the full file path, "#", then the parameters.
        FlexQuery.ArchivoQuery = IdConsulta & "@" & dirActual & "\" & Archivo & "#" & Param
        Resultado = FlexQuery.Muestra()

        If Trim(Resultado) = "" Then Exit Function

        Total = 0
        ReDim VParam(50)

        If Len(Resultado) > 0 Then

            i = 1
            PosDP = InStr(Resultado, Delimit)
            Do While PosDP > 0
                Total = Total + 1
                ' Keeps the array 50 slots beyond Total before each store, so a store never goes
                ' past the upper bound.
                If Total <= UBound(VParam) Then ReDim Preserve VParam(Total + 50)
                VParam(Total) = Mid(Resultado, i, PosDP - i)
                i = PosDP + 1
                PosDP = InStr(i, Resultado, Delimit)
            Loop
            ' A trailing piece with no closing delimiter still counts. For "a#b#c" the loop stores
            ' "a" and "b" and this step stores "c", giving Total 3. For "a#b#" this step is
            ' skipped and Total ends at 2.
            If i <= Len(Resultado) Then
                Total = Total + 1
                VParam(Total) = Mid(Resultado, i)
            End If
            ' Trim the array so UBound equals Total.
            ReDim Preserve VParam(Total)
        End If

        ' Slot 0 holds the count, which is why ListBox_Load starts at index 1.
        VParam(0) = Total
        Call_ConsF8 = True

    End Function

    ''' <summary>
    ''' Turns a value into text for SQL. When no type is passed, the type is inferred from the
    ''' value: empty is treated as string, byte as integer, and single, currency and decimal as
    ''' double.
    ''' </summary>
    Public Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = vbEmpty) As String

        If VbType = vbEmpty Then
            Select Case VarType(VbValue)
                Case vbEmpty
                    VbType = vbString
                Case vbByte
                    VbType = vbInteger
                Case vbSingle, vbCurrency, vbDecimal
                    VbType = vbDouble
                Case Else
                    VbType = VarType(VbValue)
            End Select
        End If

        Select Case VbType

            Case vbString
                ' Doubling single quotes keeps the text literal inside SQL quotes, so it's becomes
                ' it''s.
                Vb2Sql = Replace(VbValue, "'", "''")

            Case vbDouble
                ' Commas become dots, so a value formatted as 3,5 under a comma-decimal culture is
                ' sent as 3.5.
                Vb2Sql = Replace(Format(VbValue, ""), ",", ".")

            Case vbInteger, 20  'long
                Vb2Sql = Format(VbValue, "")

            Case vbDate
                ' 01/01/1900 is the empty-date marker that Sql2Vb produces for null, so it goes
                ' out as an empty string.
                If VbValue = "01/01/1900" Then
                    Vb2Sql = ""
                Else
                    Vb2Sql = Format(VbValue, "dd\/MM\/yyyy")
                End If

            Case vbBoolean
                ' Booleans are written as "S" or "N".
                Vb2Sql = IIf(VbValue, "S", "N")

            Case Else
                Vb2Sql = VbValue

        End Select

    End Function
    ''' <summary>
    ''' Reverses Vb2Sql for a target type. A database null becomes that type's default: an empty
    ''' string, 0, 01/01/1900 or False.
    ''' </summary>
    Public Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object

        Select Case VbType

            Case vbString
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Sql2Vb = SqlValue

            Case vbDouble
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                ' Val reads only dot decimals, hence the comma replacement just before it.
                Sql2Vb = Val(SqlValue)

            Case vbInteger, 20 'long
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                Sql2Vb = CLng(Val(SqlValue))

            Case vbDate
                If VarType(SqlValue) = vbNull Then SqlValue = "01/01/1900"
                ' A real 1900-01-01 date is normalised to the same marker as null.
                If SqlValue = DateSerial(1900, 1, 1) Then SqlValue = "01/01/1900"
                Sql2Vb = SqlValue

            Case vbBoolean
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                ' Only an exact "S" gives True; "N", null and anything else give False.
                Sql2Vb = (SqlValue = "S")

            Case Else
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Sql2Vb = SqlValue

        End Select

    End Function
    ''' <summary>
    ''' Parses a semicolon-separated connection string into the module globals and rebuilds it with
    ''' only SERVER, UID, PWD and DATABASE. Keys are matched case-sensitively and other keys are
    ''' dropped. A missing key leaves that global's previous value in place.
    ''' </summary>
    Public Function ConstruyeConexNet(ByVal ADODBConexion As String) As String

        Dim vConexion() As String
        Dim strLinea As String

        vConexion = Split(ADODBConexion, ";")
        For Each strLinea In vConexion
            If strLinea.IndexOf("SERVER=") >= 0 Then
                ' IndexOf is zero-based and Mid is one-based, so +2 starts right after "=". For
                ' "SERVER=db1", IndexOf gives 6 and Mid from position 8 returns "db1".
                StrServer = Mid(strLinea, strLinea.IndexOf("=") + 2)
            ElseIf strLinea.IndexOf("UID=") >= 0 Then
                StrUid = Mid(strLinea, strLinea.IndexOf("=") + 2)
                If StrUsrFlex = "" Then StrUsrFlex = StrUid
            ElseIf strLinea.IndexOf("PWD=") >= 0 Then
                StrPwd = Mid(strLinea, strLinea.IndexOf("=") + 2)
                If StrPwdFlex = "" Then StrPwdFlex = StrPwd
            ElseIf strLinea.IndexOf("DATABASE=") >= 0 Then
                StrDB = Mid(strLinea, strLinea.IndexOf("=") + 2)
            End If
        Next

        ConstruyeConexNet = "SERVER=" & StrServer & ";UID=" & StrUid & ";PWD=" & StrPwd & ";DATABASE=" & StrDB

    End Function
    ''' <summary>
    ''' Fills the combo from index 1 upward, skipping slot 0, which in arrays from Call_ConsF8 holds
    ''' the count.
    ''' </summary>
    Public Sub ListBox_Load(ByVal cbo As ComboBox, ByVal Vec As Object)

        Dim i As Integer

        cbo.Items.Clear()

        For i = 1 To UBound(Vec)
            cbo.Items.Add(Vec(i))
        Next

    End Sub
    ''' <summary>
    ''' Selects Value in the combo and returns whether it was accepted. If the text already equals
    ''' Value it returns at once, and an editable combo simply takes any text.
    ''' </summary>
    Public Function ListBox_Set(ByVal cbo As ComboBox, ByVal Value As String, Optional ByVal ShowError As Boolean = True) As Boolean

        Dim i As Integer

        If cbo.Text = Value Then
            ListBox_Set = True
            Exit Function
        End If

        If cbo.DropDownStyle <> ComboBoxStyle.DropDownList Then
            cbo.Text = Value
            ListBox_Set = True
            Exit Function
        End If

        ' A fixed drop-down list is searched case-insensitively.
        For i = 0 To cbo.Items.Count - 1
            If StrComp(cbo.Items.Item(i), Value, CompareMethod.Text) = 0 Then
                cbo.SelectedIndex = i
                ListBox_Set = True
                Exit Function
            End If
        Next i

        ' With no match the selection is cleared. An empty Value still counts as success; any
        ' other value fails and shows a message when ShowError is set.
        cbo.SelectedIndex = -1
        ListBox_Set = (Len(Value) = 0)

        If ShowError And Len(Value) > 0 Then
            MsgBox("Valor '" & Value & "' inválido para seleccionar lista en formulario", MsgBoxStyle.Critical)
        End If

    End Function

End Module
