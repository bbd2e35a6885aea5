Imports RalraDor.CylaLia

Public Interface ITreeItemManager

    'Carga el xml del item actual
    Function LoadXml(ByVal sXml As String) As Boolean

    ''' <summary>
    ''' Links this item to its parent item in the tree.
    ''' </summary>
    Function SetParent(ByVal oParent As ITreeItemManager) As Boolean

#Region "Propiedades del item"
    'Propiedad que determina si el item es una rama o una hoja
    ReadOnly Property IsLeaf() As Boolean


    ''' <summary>
    ''' True for the top item of the tree.
    ''' </summary>
    ReadOnly Property IsRoot() As Boolean
#End Region

#Region "Métodos del item"


    Function SetIsLeaf(Optional ByVal sValue As Boolean = True) As Boolean

    Function GetXml() As String

    'Para que a partir de un idNode setee las propiedades del nodo y la clave primaria
    Function SetXmlIdNode(ByVal IdNode As Integer) As Boolean
    'Para que a partir de la clave primaria setee las propiedades del nodo
    Function GetXmlIdNode(ByRef IdNode As Integer) As Boolean
#End Region

    'propiedades
    Function AddProperty(ByVal sName As String, ByVal Value As Object) As Boolean

    Function AddProperties(ByVal xmlListProp As String) As Boolean

    Function RemoveProperty(ByVal sName As String, ByVal Value As Object) As Boolean

    'Trabajar con el XML en memoria como modelo de datos
    Function GetPropertyValue(ByVal sName As String, ByRef Value As String) As Boolean


    ''' <summary>
    ''' Ties implementers to Chilkat.Xml as the node representation.
    ''' </summary>
    Function SetXmlNode(ByVal oXml As Chilkat.Xml) As Boolean


    ''' <summary>
    ''' oChild is ByRef so that the found item can be handed back. The Boolean result reports
    ''' success.
    ''' </summary>
    Function GetFirstChild(ByRef oChild As ITreeItemManager) As Boolean

    ''' <summary>
    ''' Same ByRef pattern as GetFirstChild, for walking the children.
    ''' </summary>
    Function GetNextSibling(ByRef oChild As ITreeItemManager) As Boolean


End Interface
