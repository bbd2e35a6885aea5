''' <summary>
''' Represents one node of a tree held in a Chilkat XML element, with named properties, leaf and
''' root state, a parent link and an XML node id. Children are walked with GetFirstChild and then
''' GetNextSibling, and results come back through ByRef parameters.
''' </summary>
Public Interface ITreeItemManager
    Function AddProperty(ByVal sName As String, ByVal Value As Object) As Boolean
    Function AddProperties(ByVal xmlListProp As String) As Boolean
    Function RemoveProperty(ByVal sName As String, ByVal Value As Object) As Boolean
    Function LoadXml(ByVal sXml As String) As Boolean
    Function SetIsLeaf(Optional ByVal sValue As Boolean = True) As Boolean
    Function SetParent(ByVal oParent As ITreeItemManager) As Boolean
    ReadOnly Property IsLeaf() As Boolean
    ReadOnly Property IsRoot() As Boolean
    Function GetXml() As String
    Function SetXmlIdNode(ByVal IdNode As Integer) As Boolean
    Function SetXmlNode(ByVal oXml As Chilkat.Xml) As Boolean
    Function GetXmlIdNode(ByRef IdNode As Integer) As Boolean
    Function GetPropertyValue(ByVal sName As String, ByRef Value As String) As Boolean
    Function GetFirstChild(ByRef oChild As ITreeItemManager) As Boolean
    Function GetNextSibling(ByRef oChild As ITreeItemManager) As Boolean
End Interface
