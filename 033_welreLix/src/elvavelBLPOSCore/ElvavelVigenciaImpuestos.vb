' Holds two public object arrays and a formula string, without logic.
Namespace elvavelBLPOSCore
Public Class ElvavelVigenciaImpuestos
  Public VarsvigF() As Object
  Public VarsvigP() As Object
  Public Formula As String
End Class
End Namespace
