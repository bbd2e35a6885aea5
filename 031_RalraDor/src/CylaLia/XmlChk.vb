' Walks a Chilkat.Xml element down a slash-separated path of tags such as "Elmt1/Elmt2/Elmt3".
' GetElmtValue returns the text content of the element reached and GetElmt the element itself;
' both use the same walk and give "" or Nothing when a step finds no child with the expected tag.
Imports System.Xml
Imports Chilkat

Namespace CylaLia
Public Class XmlChk

    Public Shared Function GetElmtValue(ByVal oXml As Chilkat.Xml, ByVal sPath As String) As String

        GetElmtValue = ""
        ' Buscar el valor de la ruta pasada, Ej: Elmt1/Elmt2/Elmt3
        Dim sListElmt() As String = Nothing
        Dim i As Integer
        Dim oXmlParent As Chilkat.Xml
        Dim sTagCurr As String
        Dim iAmount As Integer

        sListElmt = Split(sPath, "/")
        If oXml Is Nothing Or sListElmt Is Nothing Then Return GetElmtValue
        iAmount = sListElmt.Length
        ' One-segment paths: when oXml has exactly one child, oXml itself is the answer rather
        ' than that child; otherwise the child tagged with the segment is. Longer paths ignore
        ' this choice and restart from the child tagged with the first segment.
        If oXml.NumChildren = 1 Then
            oXmlParent = oXml
        Else
            oXmlParent = oXml.GetChildWithTag(sListElmt(0))
        End If

        If iAmount = 1 Then
            'Buscar el nodo Raiz, podria ser el oXml
            If Not oXmlParent Is Nothing Then
                GetElmtValue = oXmlParent.Content
            End If
            Return GetElmtValue
        End If

        Dim iLast As Integer = sListElmt.GetUpperBound(0)
        oXmlParent = oXml.GetChildWithTag(sListElmt(0))

        If Not oXmlParent Is Nothing Then
            ' Each step descends one level: for "A/B/C" the walk goes to A, then A's child B, then
            ' B's child C, whose content is returned. A current element already carrying the final
            ' tag is taken without descending.
            For i = 1 To iLast
                sTagCurr = sListElmt(i)
                If oXmlParent.Tag = sTagCurr And i = iLast Then
                    GetElmtValue = oXmlParent.Content
                    Exit For
                End If
                oXmlParent = oXmlParent.GetChildWithTag(sTagCurr)
                If oXmlParent Is Nothing Then Exit For 'No lo encontro salir
                If oXmlParent.Tag = sTagCurr And i = iLast Then
                    GetElmtValue = oXmlParent.Content
                    Exit For
                End If
                If oXmlParent.Tag <> sTagCurr Then Exit For
            Next
        End If

    End Function

    ''' <summary>
    ''' Same walk as GetElmtValue, returning the element itself; Nothing when a step misses.
    ''' </summary>
    Public Shared Function GetElmt(ByVal oXml As Chilkat.Xml, ByVal sPath As String) As Chilkat.Xml

        Dim sListElmt() As String = Nothing
        Dim i As Integer
        Dim oXmlParent As Chilkat.Xml
        Dim sTagCurr As String
        Dim iAmount As Integer
        Dim oXmlRet As Chilkat.Xml = Nothing
        sListElmt = Split(sPath, "/")

        If oXml Is Nothing Or sListElmt Is Nothing Then Return oXmlRet
        iAmount = sListElmt.Length
        If oXml.NumChildren = 1 Then
            oXmlParent = oXml
        Else
            oXmlParent = oXml.GetChildWithTag(sListElmt(0))
        End If

        If iAmount = 1 Then
            If Not oXmlParent Is Nothing Then
                oXmlRet = oXmlParent
            End If
            Return oXmlRet
        End If

        Dim iLast As Integer = sListElmt.GetUpperBound(0)
        oXmlParent = oXml.GetChildWithTag(sListElmt(0))

        If Not oXmlParent Is Nothing Then
            For i = 1 To iLast
                sTagCurr = sListElmt(i)
                If oXmlParent.Tag = sTagCurr And i = iLast Then
                    oXmlRet = oXmlParent
                    Exit For
                End If
                oXmlParent = oXmlParent.GetChildWithTag(sTagCurr)
                If oXmlParent Is Nothing Then Exit For 'No lo encontro salir
                If oXmlParent.Tag = sTagCurr And i = iLast Then
                    oXmlRet = oXmlParent
                    Exit For
                End If
                If oXmlParent.Tag <> sTagCurr Then Exit For
            Next
        End If

        Return oXmlRet

    End Function

End Class
End Namespace
