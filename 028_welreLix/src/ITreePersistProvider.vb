''' <summary>
''' Loads and saves a tree's XML through a store chosen by a base name, a connection string or a
''' file path. Load selects a tree by numeric id and LoadByName selects it by name. SetCurrentXml
''' and GetXml pass the current XML in and out of the provider.
''' </summary>
Public Interface ITreePersistProvider
    Function Init(Optional ByVal sBase As String = "",
                    Optional ByVal sCnn As String = "",
                    Optional ByVal sFilePath As String = "") As Boolean

    Function Load(ByVal TreeId As Long,
                    Optional ByVal sCnn As String = "",
                    Optional ByVal sFilePath As String = "") As Boolean

    Function LoadByName(ByVal sTreeName As String,
                            Optional ByVal sCnn As String = "",
                            Optional ByVal sFilePath As String = "") As Boolean

    Function Save(Optional ByVal sCnn As String = "",
                    Optional ByVal sFilePath As String = "") As Boolean

    Function SetCurrentXml(ByVal sXml As String) As Boolean

    Function GetXml() As String

End Interface
