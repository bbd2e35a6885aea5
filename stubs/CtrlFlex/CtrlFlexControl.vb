' Stand-in for the CtrlFlex COM control (no COM here): hands out the token that the programs give
' to Flex32.Security before signing in.

Public Class CtrlFlexControl
    ''' <summary>
    ''' A new token for each call.
    ''' </summary>
    Public Function GetToken() As String
        Return Guid.NewGuid().ToString("N")
    End Function
End Class

''' <summary>
''' The creatable class behind CtrlFlexControl, as COM interop names it.
''' </summary>
Public Class CtrlFlexControlClass
    Inherits CtrlFlexControl
End Class
