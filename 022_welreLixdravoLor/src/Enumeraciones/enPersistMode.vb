' Names two persistence modes, where pmClass has the value zero and pmPersistEngine has the value
' one.
Namespace Enumeraciones
    Public Enum enPersistMode
        pmClass
        pmPersistEngine
    End Enum
End Namespace
