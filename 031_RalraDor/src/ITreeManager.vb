' Declares the contract for a tree held as an in-memory XML model. Nodes and items are added,
' removed and looked up by key, name or attribute value, and the model can be exported or loaded
' as XML text. Init receives the tree name and key, the persistence type, an optional provider,
' and connection and base data. GetPersistProvider hands back the provider that loads or saves the
' model.
Imports RalraDor.CylaLia
Imports RalraDor.CylaLia.CylaLia.enTypePersist

Public Interface ITreeManager


    ''' <summary>
    ''' Every parameter is optional. TypePersist defaults to tpDataEngine from the imported
    ''' enTypePersist, and oPersistProvider may be Nothing.
    ''' </summary>
    Function Init(Optional ByVal sTreeName As String = "", Optional ByVal sTreeIdKey As String = "", Optional ByVal TypePersist As RalraDor.CylaLia.CylaLia.enTypePersist = tpDataEngine, Optional ByVal oPersistProvider As RalraDor.ITreePersistProvider = Nothing, Optional ByVal sCnn As String = "", Optional ByVal sBase As String = "", Optional ByVal sTypeName As String = "", Optional ByVal sXmlProperties As String = "") As Boolean

    Function GetPersistProvider() As ITreePersistProvider

#Region "Métodos ITree Las propiedad se agregan al nodo (XML) para abstraer la clase del modelo"

    Function AddNode(ByVal sName As String, Optional ByVal Key As String = "", Optional ByVal sToNodeKey As String = "", Optional ByVal sTypeName As String = "", Optional ByVal sXmlProperties As String = "", Optional ByVal sTagName As String = "") As Boolean

    Function RemoveNode(ByVal Key As String, Optional ByVal sToNodeName As String = "") As Boolean

    Function RemoveNodeByName(ByVal Name As String, Optional ByVal sToNodeName As String = "") As Boolean

    Function RemoveNodesByAttrValue(ByVal AttrName As String, ByVal AttValue As String, Optional ByVal NodeName As String = "", Optional ByVal TagName As String = "", Optional ByVal OnlyIsLeaf As Boolean = False) As Boolean

    Function AddItem(ByVal sItemName As String, ByVal Key As String, Optional ByVal sToNodeKey As String = "", Optional ByVal sTypeName As String = "", Optional ByVal sXmlProperties As String = "", Optional ByVal sTagName As String = "") As Boolean

    Function RemoveItem(ByVal Key As String, Optional ByVal sToNodeName As String = "", Optional ByVal sTagName As String = "", Optional ByVal sElementType As String = "") As Boolean

    ''' <summary>
    ''' Unlike the other mutators, both SetItem overloads return a String rather than a success
    ''' flag. One takes a name, key and element type, and the other takes an XML fragment.
    ''' </summary>
    Function SetItem(ByVal sItemName As String, ByVal Key As String, ByVal sElementType As String, Optional ByVal sToNodeName As String = "") As String

    Function SetItem(ByVal sXml As String, ByVal sToNodeName As String) As String

    ''' <summary>
    ''' Lookups return success as a Boolean and pass the match back through the ByRef
    ''' ITreeItemManager argument. GetItem also reports through IsLeaf whether that match is a leaf.
    ''' </summary>
    Function GetItem(ByRef oNode As ITreeItemManager, ByVal Key As String, ByRef IsLeaf As Boolean) As Boolean

    Function GetNodeByKey(ByRef oNode As ITreeItemManager, ByVal Key As String, Optional ByVal sTagName As String = "") As Boolean

    ''' <summary>
    ''' Key is ByRef and optional, so a caller can also receive the root's key.
    ''' </summary>
    Function GetRoot(ByRef oNode As ITreeItemManager, Optional ByRef Key As String = "") As Boolean

    Function GetNodeByName(ByRef oNode As ITreeItemManager, ByVal Name As String, Optional ByVal sTagName As String = "") As Boolean

    Function GetNodeByAttrValue(ByRef oNode As ITreeItemManager, ByVal AttrName As String, ByVal AttValue As String, Optional ByVal NodeName As String = "") As Boolean

#End Region

#Region "Manejo de XML (modelo en memoria)"

    Function GetXml() As String

    Function LoadXml(ByVal sXml As String) As Boolean

    Function Clear() As Boolean
#End Region
End Interface
