Imports System.Xml

''' <summary>
''' The keys of a program's configuration file (the appSettings of &lt;exe&gt;.config): read with
''' Read, looked up with GetString and GetBool, and written back to the file by SetValue.
''' </summary>
Public Class Settings

    Private _oDoc As XmlDocument = Nothing

    ''' <summary>
    ''' The file read and written; by default the running program's own configuration file.
    ''' </summary>
    Public Property FilePath As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile

    ''' <summary>
    ''' Loads the file. On failure returns False with the reason in sStatus.
    ''' </summary>
    Public Function Read(ByRef sStatus As String) As Boolean
        sStatus = ""
        Try
            Dim oDoc As New XmlDocument
            oDoc.Load(FilePath)
            _oDoc = oDoc
            Return True
        Catch ex As Exception
            sStatus = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The key's value; "" when the key or the file is missing. Reads the file if Read was not
    ''' called.
    ''' </summary>
    Public Function GetString(ByVal sKey As String) As String
        Dim oNode As XmlElement = GetNode(sKey)
        If oNode Is Nothing Then Return ""
        Return oNode.GetAttribute("value")
    End Function

    ''' <summary>
    ''' The key's value as a Boolean ("True", "False" or a number); False when the key is missing.
    ''' </summary>
    Public Function GetBool(ByVal sKey As String) As Boolean
        Dim sValue As String = GetString(sKey)
        If sValue.Length = 0 Then Return False
        Return CBool(sValue)
    End Function

    ''' <summary>
    ''' Sets the key's value, adding the key when missing, and saves the file.
    ''' </summary>
    Public Sub SetValue(ByVal sKey As String, ByVal sValue As String)
        Dim oNode As XmlElement = GetNode(sKey)
        If oNode Is Nothing Then
            If _oDoc Is Nothing Then
                _oDoc = New XmlDocument
                _oDoc.LoadXml("<configuration/>")
            End If
            Dim oApp As XmlNode = _oDoc.SelectSingleNode("/configuration/appSettings")
            If oApp Is Nothing Then oApp = _oDoc.DocumentElement.AppendChild(_oDoc.CreateElement("appSettings"))
            oNode = _oDoc.CreateElement("add")
            oNode.SetAttribute("key", sKey)
            oApp.AppendChild(oNode)
        End If
        oNode.SetAttribute("value", sValue)
        _oDoc.Save(FilePath)
    End Sub

    Private Function GetNode(ByVal sKey As String) As XmlElement
        If _oDoc Is Nothing Then Read("")
        If _oDoc Is Nothing Then Return Nothing
        For Each oNode As XmlElement In _oDoc.SelectNodes("/configuration/appSettings/add")
            If oNode.GetAttribute("key") = sKey Then Return oNode
        Next
        Return Nothing
    End Function

End Class
