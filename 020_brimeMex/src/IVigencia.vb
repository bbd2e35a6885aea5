Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface IVigencia
        ''' <summary>
        '''     de frecuencia a dias
        ''' </summary>
        Property VarsvigF As Object

        ''' <summary>
        '''     valornadias
        ''' </summary>
        Property VarsvigP As Object
        ''' <summary>
        ''' FormulaVig is a String, while VarsvigF and VarsvigP are untyped Object.
        ''' </summary>
        Property FormulaVig As String
    End Interface
End Class
