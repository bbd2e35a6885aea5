''' <summary>
''' Builds and queries one in-memory XML tree held in a single Chilkat.Xml document whose top
''' element is tagged Root, with the other elements tagged Node unless a caller picks a tag. Init
''' wires the persistence provider, sets the encoding and names the Root element through AddNode.
''' Later AddNode or AddItem calls attach new elements beneath the element whose Key matches, or
''' else under the document element. Lookups go through GetNodeByAttrValue, which searches by tag
''' and attribute and wraps the hit in a TreeItemManager, and GetItemArray walks that wrapper's
''' children to list key and name pairs. GetXml, LoadXml and Clear act on the whole document.
''' </summary>
Public Class TreeManager
	Implements ITreeManager, IGetStatus

       Private _ErrorFound As Boolean = False
       Private _Status As String = ""

       ''' <summary>
       ''' When Init receives no provider, a TreePersistProvider initialised with the base and
       ''' connection strings is used; this class only hands it out through GetPersistProvider.
       ''' </summary>
       Private poTreePersistProvider As ITreePersistProvider 'lo desacoplo de la implementación real
       Private poXml As New Chilkat.Xml 'referencia al documento Xml que voy a manipular  
       ''' <summary>
       ''' Applied to the document's Encoding in Init.
       ''' </summary>
       Private pEncode As String = "ISO-8859-1"

       Public Function Init(Optional ByVal sTreeName As String = "" _
                      , Optional ByVal sTreeIdKey As String = "" _
                      , Optional ByVal TypePersist As valsaVik.valsaVik.enTypePersist = valsaVik.valsaVik.enTypePersist.tpDataEngine _
                      , Optional ByVal oPersistProvider As ITreePersistProvider = Nothing _
                      , Optional ByVal sCnn As String = "" _
                      , Optional ByVal sBase As String = "" _
                      , Optional ByVal sTypeName As String = "" _
                      , Optional ByVal sXmlProperties As String = "") As Boolean Implements ITreeManager.Init

           Init = True

           poTreePersistProvider = oPersistProvider
           If poTreePersistProvider Is Nothing Then
               poTreePersistProvider = New TreePersistProvider
               poTreePersistProvider.Init(sBase, sCnn)
           End If

           ' Blank name defaults to Root and blank key to the name, e.g. Init() with no arguments
           ' gives a Root element whose Key and Name are both Root.
           If sTreeName.Trim.Length = 0 Then sTreeName = "Root"
           If sTreeIdKey.Trim.Length = 0 Then sTreeIdKey = sTreeName

           poXml.Encoding = pEncode

           ' The Root tag and empty parent key make AddNode rewrite the document element itself
           ' instead of adding a child.
           AddNode(sTreeName, sTreeIdKey, "", sTypeName, sXmlProperties, "Root")
       End Function
       Public Function AddNode(ByVal sName As String, _
                          Optional ByVal Key As String = "", _
                          Optional ByVal sToNodeKey As String = "", _
                          Optional ByVal sTypeName As String = "", _
                          Optional ByVal sXmlProperties As String = "", _
                          Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.AddNode
           Dim oXmlNode As Chilkat.Xml 'el nuevo que estoy generando
           Dim oXmlFoundNode As Chilkat.Xml
           Dim oXmlParentNode As Chilkat.Xml
           AddNode = True
           oXmlNode = New Chilkat.Xml
           Dim oXmlNewNode As Chilkat.Xml

           ' Key falls back to the name and the tag to Node, e.g. AddNode("Docs") gives a Node
           ' element with Key and Name both Docs.
           If Key.Trim.Length = 0 Then Key = sName
           If sTagName.Trim.Length = 0 Then sTagName = "Node"

           ' While the document element has no tag yet, the added node becomes the root whatever
           ' tag was asked for, so the first AddNode on a fresh document names the document
           ' element.
           If poXml.Tag.Trim.Length = 0 Then sTagName = "Root"

           ' Default parent is the document element.
           oXmlParentNode = poXml
           If sToNodeKey.Trim.Length > 0 Then
               ' The parent is searched among elements with the new node's own tag, then among
               ' "Node" elements. When no element has that Key, the node is attached to the
               ' document element.
               oXmlFoundNode = poXml.SearchForAttribute(Nothing, sTagName, "Key", sToNodeKey)
               ' The fallback search runs only when the first search failed and the requested tag
               ' was not already Node.
               If oXmlFoundNode Is Nothing And sTagName <> "Node" Then
                   oXmlFoundNode = poXml.SearchForAttribute(Nothing, "Node", "Key", sToNodeKey)
               End If
               If Not oXmlFoundNode Is Nothing Then
                   oXmlParentNode = oXmlFoundNode
               End If
           End If

           ' The Root branch writes Key and Name onto the chosen parent (the document element
           ' unless sToNodeKey matched) and adds no element; sXmlProperties is not read here.
           If sTagName = "Root" Then
               With oXmlParentNode
                   .Tag = sTagName
                   If .HasAttribute("Key") Then
                       .UpdateAttribute("Key", Key)
                   Else
                       .AddAttribute("Key", Key)
                   End If
                   If .HasAttribute("Name") Then
                       .UpdateAttribute("Name", sName)
                   Else
                       .AddAttribute("Name", sName)
                   End If
               End With
           Else
               ' A new element gets Key and Name first, then any extra attributes taken from
               ' sXmlProperties.
               With oXmlNode
                   .Tag = sTagName
                   .AddAttribute("Key", Key)
                   .AddAttribute("Name", sName)

                   'agrego los atributos del xml properties
                   If sXmlProperties.Trim.Length > 0 Then
                       Dim oXmlProp As New Chilkat.Xml
                       Dim sAux As Array
                       oXmlProp.LoadXml(sXmlProperties)

                       ' A properties document with no child elements is read as one name=value
                       ' pair from its text, e.g. <p>Color=Red</p> adds Color="Red"; text without
                       ' "=" adds nothing, and anything after a second "=" is dropped.
                       If oXmlProp.NumChildren = 0 Then 'el xml properties no trae el tag node
                           sAux = Split(oXmlProp.Content, "=")

                           If UBound(sAux) > 0 Then .AddAttribute(sAux(0), sAux(1))

                       Else
                           ' Otherwise each child element becomes one attribute named by its tag
                           ' with its text as value, e.g. <p><Color>Red</Color><Size>3</Size></p>
                           ' adds Color and Size.
                           oXmlNewNode = oXmlProp.FirstChild
                           Do While Not oXmlNewNode Is Nothing
                               .AddAttribute(oXmlNewNode.Tag, oXmlNewNode.Content)
                               oXmlNewNode = oXmlNewNode.NextSibling
                           Loop
                       End If
                   End If
               End With
           End If

           ' The element is attached only once fully built; in the Root case the parent was
           ' already changed in place.
           If sTagName <> "Root" Then oXmlParentNode.AddChildTree(oXmlNode)

       End Function

       Public Function RemoveNode(ByVal Key As String, Optional ByVal sToNodeName As String = "") As Boolean Implements ITreeManager.RemoveNode
           RemoveNode = RemoveNodesByAttrValue("Key", Key, sToNodeName, "", False)
       End Function
       Public Function RemoveNodeByName(ByVal Name As String, Optional ByVal sToNodeName As String = "") As Boolean Implements ITreeManager.RemoveNodeByName
           RemoveNodeByName = RemoveNodesByAttrValue("Name", Name, sToNodeName, "", False)
       End Function
       Public Function RemoveNodesByAttrValue(ByVal AttrName As String _
                              , ByVal AttValue As String _
                              , Optional ByVal NodeName As String = "" _
                              , Optional ByVal TagName As String = "" _
                              , Optional ByVal OnlyIsLeaf As Boolean = False) As Boolean Implements ITreeManager.RemoveNodesByAttrValue

           'Busco la clave del child
           Dim oChild As ITreeItemManager = Nothing
           If GetNodeByAttrValue(oChild, AttrName, AttValue, TagName) Then
               If Not oChild Is Nothing Then
                   If (Not OnlyIsLeaf) Or (OnlyIsLeaf And oChild.IsLeaf) Then
                   End If
               End If
           End If
       End Function

       Public Function AddItem(ByVal sItemName As String, ByVal Key As String, Optional ByVal sToNodeKey As String = "", Optional ByVal sTypeName As String = "", Optional ByVal sXmlProperties As String = "", Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.AddItem
           AddItem = True
           ' Arguments pass straight through, so AddNode's defaults for key, tag and root apply,
           ' and True is returned without checking AddNode's outcome.
           AddNode(sItemName, Key, sToNodeKey, sTypeName, sXmlProperties, sTagName)
       End Function
       Public Function RemoveItem(ByVal Key As String, Optional ByVal sToNodeName As String = "", Optional ByVal sTagName As String = "", Optional ByVal sElementType As String = "") As Boolean Implements ITreeManager.RemoveItem
           RemoveItem = True
           RemoveItem = RemoveNodesByAttrValue("Key", Key, sToNodeName, sTagName, True)
       End Function
       Public Function SetItem(ByVal sXml As String, ByVal sToNodeName As String) As String Implements ITreeManager.SetItem
           SetItem = ""
       End Function
       Public Function SetItem(ByVal sItemName As String, ByVal Key As String, ByVal sElementType As String, Optional ByVal sToNodeName As String = "") As String Implements ITreeManager.SetItem
           SetItem = ""
       End Function
       Public Function GetItem(ByRef oNode As ITreeItemManager, ByVal Key As String, ByRef IsLeaf As Boolean) As Boolean Implements ITreeManager.GetItem
           'trae item y sus children
           IsLeaf = False
           ' IsLeaf stays False when nothing is found; the lookup uses the default Node tag, and
           ' Key "0" reaches the Root element.
           GetItem = GetNodeByKey(oNode, Key)
           If Not oNode Is Nothing Then
               IsLeaf = oNode.IsLeaf
           End If
       End Function
       Public Function GetItemArray(ByVal sKey As String, Optional ByVal bGetAll As Boolean = True) As System.Array Implements ITreeManager.GetItemArray
           'Trae los hijos de un item: segmento ya que el item está en el nivel superior
           Dim oAux As valsaVik.cCodDesc
           ' Each qualifying child becomes a cCodDesc built from its Key and Name.
           Dim arrAux As New Collections.ArrayList
           Dim oNodeHead As ITreeItemManager = Nothing
           Dim bFound As Boolean = GetNodeByKey(oNodeHead, sKey)
           Dim oChild As ITreeItemManager = Nothing
           Dim sChildKey As String = ""
           Dim sName As String = ""

           If bFound And Not oNodeHead Is Nothing Then
               ' oChild starts as Nothing, so GetFirstChild creates the cursor, and GetNextSibling
               ' then moves that same object along the siblings.
               oNodeHead.GetFirstChild(oChild)
               Do While Not oChild Is Nothing
                   ' With bGetAll False only children that have children of their own are listed,
                   ' e.g. a child with NumChildren 0 is skipped.
                   If (Not oChild.IsLeaf) Or (bGetAll) Then
                       oChild.GetPropertyValue("Key", sChildKey)
                       oChild.GetPropertyValue("Name", sName)
                       ' Children with a blank Key are left out of the list.
                       If sChildKey.Trim.Length > 0 Then
                           oAux = New valsaVik.cCodDesc(sChildKey, sName)
                           arrAux.Add(oAux)
                       End If
                   End If
                   oChild.GetNextSibling(oChild)
                   ' The cursor object itself is never set to Nothing, so the loop ends on the XML
                   ' text: past the last sibling the cursor holds no element and GetXml returns an
                   ' empty string.
                   If oChild.GetXml.Trim.Length = 0 Then Exit Do
               Loop
           End If
           ' A missing key or one with no listed children yields Nothing rather than an empty
           ' array.
           If arrAux.Count > 0 Then
               GetItemArray = arrAux.ToArray()
           Else
               GetItemArray = Nothing
           End If
       End Function

       Public Function GetRoot(ByRef oNode As ITreeItemManager, Optional ByRef Key As String = "") As Boolean Implements ITreeManager.GetRoot
           GetRoot = False
           'el root lo solicito para Collapsar: vuelve con el elemento root (sinko solo cabecera)
           GetRoot = True
           Key = ""
           ' oNode is cleared first, so an object the caller passed in is replaced rather than
           ' re-pointed, unlike GetNodeByAttrValue.
           oNode = Nothing
           If Not poXml Is Nothing Then
               ' Only a document element tagged Root is returned; otherwise oNode stays Nothing,
               ' Key stays empty and the result is still True.
               If poXml.Tag = "Root" Then
                   If oNode Is Nothing Then oNode = New TreeItemManager
                   oNode.SetXmlIdNode(poXml.TreeId)
                   oNode.SetXmlNode(poXml)
               End If
               If Not oNode Is Nothing Then
                   oNode.GetPropertyValue("Key", Key)
               End If
           End If
       End Function
       Public Function GetNodeByKey(ByRef oNode As ITreeItemManager, ByVal Key As String, Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.GetNodeByKey
           GetNodeByKey = False
           GetNodeByKey = GetNodeByAttrValue(oNode, "Key", Key, sTagName)
       End Function
       Public Function GetNodeByName(ByRef oNode As ITreeItemManager, ByVal Name As String, Optional ByVal sTagName As String = "") As Boolean Implements ITreeManager.GetNodeByName
           GetNodeByName = False
           GetNodeByName = GetNodeByAttrValue(oNode, "Name", Name, sTagName)
       End Function
       Public Function GetNodeByAttrValue(ByRef oNode As ITreeItemManager, ByVal AttrName As String, ByVal AttValue As String, Optional ByVal TagName As String = "") As Boolean Implements ITreeManager.GetNodeByAttrValue
           'Voy a buscar un elemento por clave
           Dim oXmlAux As Chilkat.Xml
           GetNodeByAttrValue = False
           ' A blank tag means Node, and Key "0" is redirected to the Root tag, e.g.
           ' GetNodeByKey(n, "0") finds the document element whatever tag was passed.
           If TagName.Trim.Length = 0 Then TagName = "Node"
           If AttrName = "Key" And AttValue = "0" Then TagName = "Root"
           ' Passing Nothing as the start point searches from the top of the document, so the
           ' first element in document order with that tag and attribute value wins.
           oXmlAux = poXml.SearchForAttribute(Nothing, TagName, AttrName, AttValue)
           If Not oXmlAux Is Nothing Then
               ' An existing oNode is re-pointed rather than replaced; when nothing matches, oNode
               ' is left as it was and the result is False.
               If oNode Is Nothing Then oNode = New TreeItemManager
               oNode.SetXmlIdNode(oXmlAux.TreeId)
               oNode.SetXmlNode(oXmlAux)
               GetNodeByAttrValue = True
           End If
           If Not oXmlAux Is Nothing And Not oNode Is Nothing Then
               GetNodeByAttrValue = True
           End If
       End Function
       Public Function GetPersistProvider() As ITreePersistProvider Implements ITreeManager.GetPersistProvider
           GetPersistProvider = poTreePersistProvider
       End Function
       Public Function GetXml() As String Implements ITreeManager.GetXml
           Dim sXml As String = poXml.GetXml
           Return (sXml)
       End Function
       Public Function LoadXml(ByVal sXml As String) As Boolean Implements ITreeManager.LoadXml
           ' The whole document is replaced; the loaded top element needs the Root tag for GetRoot
           ' and Key "0" lookups to find it.
           Dim bRet As Boolean = poXml.LoadXml(sXml)
           Return (bRet)
       End Function
       Public Function Clear() As Boolean Implements ITreeManager.Clear
           poXml.Clear()
           Clear = True
       End Function

       ''' <summary>
       ''' _ErrorFound and _Status are not assigned anywhere in this class, so these report False
       ''' and an empty string.
       ''' </summary>
       Public ReadOnly Property ErrorFound As Boolean Implements IGetStatus.ErrorFound
           Get
               Return (_ErrorFound)
           End Get
       End Property
       Public ReadOnly Property Status As String Implements IGetStatus.Status
           Get
               Return (_Status)
           End Get
       End Property

   End Class
