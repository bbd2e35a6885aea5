Imports Chilkat

''' <summary>
''' Loads and saves the XML of a tree from a store given by a base and connection or by a file path.
''' </summary>
Public Interface ITreePersistProvider

#Region "Initializators para arboles de la base"
    Function Init(Optional ByVal sBase As String = "", Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean
#End Region

#Region "Carga el arbol a memoria"
    'Cargar el arbol al xml
    Function Load(ByVal TreeId As Long, Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean

    'Carga el arbol por su nombre
    'Es necesaria porque la obtencion del arbol principal es por nombre y no por Id. El id se obtiene al guardar.
    Function LoadByName(ByVal sTreeName As String, Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean

#End Region

#Region "Métodos Azúcar"
    ''' <summary>
    ''' Optional arguments allow a different connection or file to be used on this call.
    ''' </summary>
    Function Save(Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean
#End Region


#Region "Manage xml model"
    ''' <summary>
    ''' Hands the tree's XML to the provider before Save, or reads it back after Load.
    ''' </summary>
    Function SetCurrentXml(ByVal sXml As String) As Boolean

    'transferencia del modelo en el persistProvider
    Function GetXml() As String

#End Region


End Interface
