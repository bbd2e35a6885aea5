Public Enum Results
    Empty = 0
    Ok = 1
    Err = 2
    Cancel = 2
End Enum

Public Class Funciones

    '		Description:	Instantiates a List Box with Vector Values
    '		Parameter (s):	cbo  ListBox, Vec  vector with values
    '		Return Values:	Fill List Box

    Public Shared Sub ListBox_Load(ByVal cbo As Object, ByVal Vec As Object)
        Dim i As Integer

        cbo.Clear()

        ' Starts at 1, so element 0 of Vec is never added; an array holding only element 0 leaves
        ' the box empty.
        For i = 1 To UBound(Vec)
            cbo.Add(Vec(i))
        Next   ' next object
    End Sub

    Public Shared Sub ListBox_Load(ByVal cbo As Object, ByVal Vec As Object, ByVal AddNull As Boolean)
        Dim i As Integer

        cbo.Clear()

        If AddNull Then
            cbo.Add("")
        End If
        For i = 1 To UBound(Vec)
            cbo.Add(Vec(i))
        Next   ' next object
    End Sub

    '		Description:	Set a specific element in list box
    '		Parameter (s):	cbo  List Box, Value,  the text to select
    '		Return Values:	long: SUCCEED, FAIL
    '		Comment:		If the value its not in the list the function allows enter a new value


    Public Shared Function ListBox_Set(ByVal cbo As Object, ByVal Value As String) As Long
        Dim vValue As Object


        Dim i As Integer, n As Integer
        If cbo.Text = Value Then
            ListBox_Set = 1
        ElseIf cbo.DropDownStyle <> 2 Then
            cbo.Text = Value
            ListBox_Set = 1
        Else
            i = 0
            n = cbo.items.count - 1
            While i <= n
                vValue = cbo.items(i)
                ' Compare mode 1 ignores case, so "abc" selects "ABC".
                If StrComp(vValue, Value, 1) = 0 Then
                    cbo.SelectedIndex = i
                    ListBox_Set = 1
                    Exit Function
                End If
                i = i + 1
            End While
            ' With no match the selection is cleared; an empty Value still returns 1, any other
            ' text returns 2.
            cbo.SelectedIndex = -1
            If Len(Value) = 0 Then ' es un par@metro ""
                ListBox_Set = 1
            ElseIf Len(Value) > 0 Then
                ListBox_Set = 2
            End If
        End If
    End Function

End Class
