''' <summary>
''' Defines a keyed tree of nodes and leaf items that can be built, searched, exported as XML and
''' persisted. Init names the tree and picks a persistence type, which defaults to tpDataEngine, or
''' an explicit ITreePersistProvider. It can also take a connection string, a base and XML
''' properties. Nodes and items are added under a parent key and removed by key, by name or by
''' attribute value. Lookups return a Boolean and hand the found ITreeItemManager back through a
''' ByRef parameter. GetXml and LoadXml move the whole tree to and from XML text, and Clear empties
''' it.
''' </summary>
Public Interface ITreeManager
    Function Init(Optional ByVal sTreeName As String = "",
                    Optional ByVal sTreeIdKey As String = "",
                    Optional ByVal TypePersist As valsaVik.valsaVik.enTypePersist = valsaVik.valsaVik.enTypePersist.tpDataEngine,
                    Optional ByVal oPersistProvider As ITreePersistProvider = Nothing,
                    Optional ByVal sCnn As String = "",
                    Optional ByVal sBase As String = "",
                    Optional ByVal sTypeName As String = "",
                    Optional ByVal sXmlProperties As String = "") As Boolean

    Function GetPersistProvider() As ITreePersistProvider
    ''' <summary>
    ''' Unlike AddItem, the key is optional here, and sXmlProperties passes the node's extra
    ''' properties as XML text.
    ''' </summary>
    Function AddNode(ByVal sName As String, _
                    Optional ByVal Key As String = "", _
                    Optional ByVal sToNodeKey As String = "", _
                    Optional ByVal sTypeName As String = "", _
                    Optional ByVal sXmlProperties As String = "",
                    Optional ByVal sTagName As String = "") As Boolean
    Function RemoveNode(ByVal Key As String, Optional ByVal sToNodeName As String = "") As Boolean
    Function RemoveNodeByName(ByVal Name As String, Optional ByVal sToNodeName As String = "") As Boolean
    ''' <summary>
    ''' NodeName, TagName and OnlyIsLeaf are optional filters on which entries with the given
    ''' attribute value are removed; OnlyIsLeaf defaults to False.
    ''' </summary>
    Function RemoveNodesByAttrValue(ByVal AttrName As String, _
                                    ByVal AttValue As String, _
                                    Optional ByVal NodeName As String = "", _
                                    Optional ByVal TagName As String = "", _
                                    Optional ByVal OnlyIsLeaf As Boolean = False) As Boolean

    Function AddItem(ByVal sItemName As String, ByVal Key As String,
                        Optional ByVal sToNodeKey As String = "",
                        Optional ByVal sTypeName As String = "",
                        Optional ByVal sXmlProperties As String = "",
                        Optional ByVal sTagName As String = "") As Boolean

    Function RemoveItem(ByVal Key As String, Optional ByVal sToNodeName As String = "", _
                        Optional ByVal sTagName As String = "", _
                        Optional ByVal sElementType As String = "") As Boolean

    ''' <summary>
    ''' This overload builds the item from a name, a key and an element type.
    ''' </summary>
    Function SetItem(ByVal sItemName As String, ByVal Key As String,
                        ByVal sElementType As String,
                        Optional ByVal sToNodeName As String = "") As String

    ''' <summary>
    ''' This overload takes the item as a complete XML fragment instead; both overloads return a
    ''' String rather than a Boolean.
    ''' </summary>
    Function SetItem(ByVal sXml As String, ByVal sToNodeName As String) As String
    Function GetItem(ByRef oNode As ITreeItemManager,
                        ByVal Key As String, ByRef IsLeaf As Boolean) As Boolean

    ''' <summary>
    ''' Returns a System.Array rather than a typed list; bGetAll defaults to True.
    ''' </summary>
    Function GetItemArray(ByVal sKey As String, Optional ByVal bGetAll As Boolean = True) As System.Array
    Function GetNodeByKey(ByRef oNode As ITreeItemManager,
                            ByVal Key As String, Optional ByVal sTagName As String = "") As Boolean
    ''' <summary>
    ''' The root's key comes back through the optional ByRef Key alongside the node itself.
    ''' </summary>
    Function GetRoot(ByRef oNode As ITreeItemManager, Optional ByRef Key As String = "") As Boolean
    Function GetNodeByName(ByRef oNode As ITreeItemManager,
                            ByVal Name As String,
                            Optional ByVal sTagName As String = "") As Boolean

    Function GetNodeByAttrValue(ByRef oNode As ITreeItemManager,
                                ByVal AttrName As String,
                                ByVal AttValue As String,
                                Optional ByVal NodeName As String = "") As Boolean

    Function GetXml() As String
    Function LoadXml(ByVal sXml As String) As Boolean
    Function Clear() As Boolean
End Interface
