''' <summary>
''' Wraps one Chilkat.Xml element as an ITreeItemManager so callers can read a tree node by node and
''' walk it. TreeManager's lookups create or reuse an instance and pass in the element and its tree
''' id through the Friend setters SetXmlNode and SetXmlIdNode. GetFirstChild and GetNextSibling then
''' re-point a caller-supplied instance at the child or sibling element, so one object can act as a
''' moving cursor. Properties are read from XML attributes, and leaf and root status come from the
''' element's child count and tag. While no element is attached, most reads fall back to empty
''' strings, False or the stored fields.
''' </summary>
Public Class TreeItemManager
		Implements ITreeItemManager
		''' <summary>
		''' Cached leaf flag set by SetIsLeaf; reading IsLeaf with an element attached overwrites it
		''' from the child count, so the stored value only matters while no element is attached.
		''' </summary>
		Private pIsLeaf As Boolean = False
		''' <summary>
		''' Tree id recorded by SetXmlIdNode; GetXmlIdNode hands it back without consulting the
		''' element.
		''' </summary>
		Private pCurrentSubTreeId As Integer = 0
		''' <summary>
		''' Nothing until SetXmlNode is called, and set back to Nothing when a child or sibling
		''' lookup finds none.
		''' </summary>
		Private pXmlNode As Chilkat.Xml = Nothing

		Public Function AddProperties(ByVal xmlListProp As String) As Boolean Implements ITreeItemManager.AddProperties
		End Function
		Public Function AddProperty(ByVal sName As String, ByVal Value As Object) As Boolean Implements ITreeItemManager.AddProperty
		End Function
		Public Function GetXml() As String Implements ITreeItemManager.GetXml
			Dim sXml As String = ""
			If Not pXmlNode Is Nothing Then
				sXml = pXmlNode.GetXml
			End If
			Return (sXml)
		End Function
		Public ReadOnly Property IsLeaf As Boolean Implements ITreeItemManager.IsLeaf
			Get
				If Not pXmlNode Is Nothing Then
					' An element with no child elements counts as a leaf, e.g. NumChildren 0 gives
					' True and 3 gives False.
					pIsLeaf = IIf(pXmlNode.NumChildren = 0, True, False)
				End If
				Return (pIsLeaf)

			End Get

		End Property
		Public ReadOnly Property IsRoot As Boolean Implements ITreeItemManager.IsRoot
			Get
				If Not pXmlNode Is Nothing Then
					' Only the tag is checked, so any element tagged Root counts, wherever it sits
					' in the tree.
					If pXmlNode.Tag = "Root" Then Return (True)
				End If
				Return (False)
			End Get
		End Property

		Public Function LoadXml(ByVal sXml As String) As Boolean Implements ITreeItemManager.LoadXml
			LoadXml = False
			If Not pXmlNode Is Nothing Then
				LoadXml = pXmlNode.LoadXml(sXml)
			End If
		End Function
		Public Function RemoveProperty(ByVal sName As String, ByVal Value As Object) As Boolean Implements ITreeItemManager.RemoveProperty

		End Function
		Function SetParent(ByVal oParent As ITreeItemManager) As Boolean Implements ITreeItemManager.SetParent

		End Function
		Friend Function SetIsLeaf(Optional ByVal Value As Boolean = True) As Boolean Implements ITreeItemManager.SetIsLeaf
			pIsLeaf = Value
			Return (True)
		End Function

		Public Function GetXmlIdNode(ByRef IdNode As Integer) As Boolean Implements ITreeItemManager.GetXmlIdNode
			GetXmlIdNode = True
			IdNode = pCurrentSubTreeId
		End Function
		Public Function GetFirstChild(ByRef oChild As ITreeItemManager) As Boolean Implements ITreeItemManager.GetFirstChild
			Dim oXmlChild As Chilkat.Xml
			GetFirstChild = False
			If Not pXmlNode Is Nothing Then
				' FirstChild gives Nothing when there are no children, and that Nothing is still
				' pushed into oChild, so the return value, not oChild being set, tells whether a
				' child exists.
				oXmlChild = pXmlNode.FirstChild()
				GetFirstChild = Not oXmlChild Is Nothing
				' A Nothing argument is replaced by a new instance; otherwise the caller's object
				' is re-pointed, so passing the current node moves it in place.
				If oChild Is Nothing Then
					oChild = New TreeItemManager
				End If
				oChild.SetXmlNode(oXmlChild)
			End If
		End Function
		Public Function GetNextSibling(ByRef oChild As ITreeItemManager) As Boolean Implements ITreeItemManager.GetNextSibling
			Dim oXmlChild As Chilkat.Xml
			' Result stays True when this item has no element and turns False only when the
			' element has no next sibling.
			GetNextSibling = True
			If Not pXmlNode Is Nothing Then
				oXmlChild = pXmlNode.NextSibling()
				If oChild Is Nothing Then
					oChild = New TreeItemManager
				End If
				If oXmlChild Is Nothing Then
					GetNextSibling = False
				End If
				' With no sibling the target is re-pointed to Nothing and its GetXml then returns
				' an empty string, which TreeManager.GetItemArray uses to end its loop.
				oChild.SetXmlNode(oXmlChild)
			End If

		End Function
		Public Function GetPropertyValue(ByVal sName As String, ByRef sValue As String) As Boolean Implements ITreeItemManager.GetPropertyValue
			GetPropertyValue = True
			sValue = ""
			If Not pXmlNode Is Nothing Then
				' FilePath is an alias for the Key attribute, e.g. asking for FilePath returns the
				' element's Key value.
				If sName = "FilePath" Then sName = "Key"
				sValue = pXmlNode.GetAttrValue(sName)
			End If
		End Function
		Friend Function SetXmlIdNode(ByVal IdNode As Integer) As Boolean Implements ITreeItemManager.SetXmlIdNode
			pCurrentSubTreeId = IdNode
			Return (True)
		End Function
		Friend Function SetXmlNode(ByVal oXml As Chilkat.Xml) As Boolean Implements ITreeItemManager.SetXmlNode
			pXmlNode = oXml
			Return (True)
		End Function
	End Class
