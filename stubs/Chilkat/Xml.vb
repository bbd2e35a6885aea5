' Stand-in for Chilkat.Xml (the Chilkat XML component cannot be had here). Only the members that
' 028 and 031 call. Each object is one element of a tree; parsing and writing hand on to System.Xml.
Imports System.Collections.Generic
Imports System.IO

Public Class Xml

    Private Shared _lastTreeId As Integer = 0

    Private _tag As String = ""
    Private _content As String = ""
    Private _attrs As New List(Of KeyValuePair(Of String, String))
    Private _children As New List(Of Xml)
    Private _parent As Xml = Nothing
    Private _treeId As Integer

    Public Sub New()
        _lastTreeId += 1
        _treeId = _lastTreeId
    End Sub

    Public Property Tag As String
        Get
            Return _tag
        End Get
        Set(ByVal value As String)
            _tag = value
        End Set
    End Property

    Public Property Content As String
        Get
            Return _content
        End Get
        Set(ByVal value As String)
            _content = value
        End Set
    End Property

    Public Property Encoding As String = "utf-8"

    Public ReadOnly Property NumChildren As Integer
        Get
            Return _children.Count
        End Get
    End Property

    ''' <summary>The id of the tree this element belongs to: the same for every element of one tree.</summary>
    Public ReadOnly Property TreeId As Integer
        Get
            If _parent Is Nothing Then Return _treeId
            Return _parent.TreeId
        End Get
    End Property

    ''' <summary>Replaces this element (tag, attributes, content, children) with the parsed document.</summary>
    Public Function LoadXml(ByVal xmlData As String) As Boolean
        Dim doc As New System.Xml.XmlDocument
        Try
            doc.LoadXml(xmlData)
        Catch ex As System.Xml.XmlException
            Return False
        End Try
        Return Load(doc)
    End Function

    Public Function LoadXmlFile(ByVal fileName As String) As Boolean
        Dim doc As New System.Xml.XmlDocument
        Try
            doc.Load(fileName)
        Catch ex As Exception When TypeOf ex Is System.Xml.XmlException OrElse TypeOf ex Is IOException
            Return False
        End Try
        Return Load(doc)
    End Function

    Public Function SaveXml(ByVal fileName As String) As Boolean
        Try
            System.IO.File.WriteAllText(fileName, GetXml(), System.Text.Encoding.GetEncoding(Encoding))
        Catch ex As IOException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>The element and its subtree as text; the tree's top element carries the declaration.</summary>
    Public Function GetXml() As String
        If _tag = "" Then Return ""
        Dim sw As New StringWriter
        Dim settings As New System.Xml.XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True}
        Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sw, settings)
            Write(w)
        End Using
        If _parent Is Nothing Then Return "<?xml version=""1.0"" encoding=""" & Encoding & """ ?>" & vbCrLf & sw.ToString() & vbCrLf
        Return sw.ToString()
    End Function

    Public Function GetChildWithTag(ByVal tag As String) As Xml
        For Each c As Xml In _children
            If c._tag = tag Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The first element of this subtree (this one included, in document order, after afterPtr when
    ''' given) with the tag and an attribute of that name and value.
    ''' </summary>
    Public Function SearchForAttribute(ByVal afterPtr As Xml, ByVal tag As String, ByVal attr As String, ByVal valuePattern As String) As Xml
        Dim passed As Boolean = afterPtr Is Nothing
        Return Search(afterPtr, passed, tag, attr, valuePattern)
    End Function

    Private Function Search(ByVal afterPtr As Xml, ByRef passed As Boolean, ByVal tag As String, ByVal attr As String, ByVal value As String) As Xml
        If passed AndAlso _tag = tag AndAlso HasAttribute(attr) AndAlso GetAttrValue(attr) = value Then Return Me
        If Me Is afterPtr Then passed = True
        For Each c As Xml In _children
            Dim found As Xml = c.Search(afterPtr, passed, tag, attr, value)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Public Function FirstChild() As Xml
        If _children.Count = 0 Then Return Nothing
        Return _children(0)
    End Function

    Public Function NextSibling() As Xml
        If _parent Is Nothing Then Return Nothing
        Dim i As Integer = _parent._children.IndexOf(Me) + 1
        If i >= _parent._children.Count Then Return Nothing
        Return _parent._children(i)
    End Function

    ''' <summary>The attribute's value, or an empty string when the element has no such attribute.</summary>
    Public Function GetAttrValue(ByVal name As String) As String
        For Each a As KeyValuePair(Of String, String) In _attrs
            If a.Key = name Then Return a.Value
        Next
        Return ""
    End Function

    Public Function AddAttribute(ByVal name As String, ByVal value As String) As Boolean
        _attrs.Add(New KeyValuePair(Of String, String)(name, value))
        Return True
    End Function

    Public Function HasAttribute(ByVal name As String) As Boolean
        Return _attrs.Exists(Function(a) a.Key = name)
    End Function

    ''' <summary>Sets the attribute's value, adding the attribute when it is missing.</summary>
    Public Function UpdateAttribute(ByVal attrName As String, ByVal attrValue As String) As Boolean
        Dim i As Integer = _attrs.FindIndex(Function(a) a.Key = attrName)
        If i < 0 Then Return AddAttribute(attrName, attrValue)
        _attrs(i) = New KeyValuePair(Of String, String)(attrName, attrValue)
        Return True
    End Function

    ''' <summary>Moves the tree (its top element and everything below) to the end of this element's children.</summary>
    Public Function AddChildTree(ByVal tree As Xml) As Boolean
        If tree._parent IsNot Nothing Then tree._parent._children.Remove(tree)
        tree._parent = Me
        _children.Add(tree)
        Return True
    End Function

    ''' <summary>Removes the tag, attributes, content and children.</summary>
    Public Sub Clear()
        For Each c As Xml In _children
            c._parent = Nothing
        Next
        _children.Clear()
        _attrs.Clear()
        _tag = ""
        _content = ""
    End Sub

    Private Function Load(ByVal doc As System.Xml.XmlDocument) As Boolean
        Clear()
        Dim decl As System.Xml.XmlDeclaration = TryCast(doc.FirstChild, System.Xml.XmlDeclaration)
        If decl IsNot Nothing AndAlso decl.Encoding <> "" Then Encoding = decl.Encoding
        Fill(doc.DocumentElement)
        Return True
    End Function

    Private Sub Fill(ByVal el As System.Xml.XmlElement)
        _tag = el.Name
        For Each a As System.Xml.XmlAttribute In el.Attributes
            AddAttribute(a.Name, a.Value)
        Next
        For Each n As System.Xml.XmlNode In el.ChildNodes
            If TypeOf n Is System.Xml.XmlElement Then
                Dim c As New Xml
                c.Fill(DirectCast(n, System.Xml.XmlElement))
                AddChildTree(c)
            ElseIf TypeOf n Is System.Xml.XmlText OrElse TypeOf n Is System.Xml.XmlCDataSection Then
                _content &= n.Value
            End If
        Next
    End Sub

    Private Sub Write(ByVal w As System.Xml.XmlWriter)
        w.WriteStartElement(_tag)
        For Each a As KeyValuePair(Of String, String) In _attrs
            w.WriteAttributeString(a.Key, a.Value)
        Next
        If _content <> "" Then w.WriteString(_content)
        For Each c As Xml In _children
            c.Write(w)
        Next
        w.WriteEndElement()
    End Sub

End Class
