' XML-Hilfsfunktionen
Module Modul_XML
    Public Enum XML_Attribut
        InnerText
    End Enum

    ' erstes Kind-Element dieses Namens oder Nothing
    Public Function XML_getNode(ByVal Knoten As XmlNode, ByVal Name As String) As XmlNode
        For Each n As XmlNode In Knoten.ChildNodes
            ' Only direct children count, and the name is compared case-sensitively; text and
            ' comment nodes are skipped.
            If n.NodeType = XmlNodeType.Element AndAlso n.Name = Name Then Return n
        Next
        Return Nothing
    End Function

    ' Text des Kind-Elements oder Standard
    Public Function XML_getValueString(ByVal Knoten As XmlNode, ByVal Name As String, ByVal Attribut As XML_Attribut, ByVal Standard As String) As String
        Dim n = XML_getNode(Knoten, Name)
        ' An element that exists but is empty returns "" rather than Standard; nested elements
        ' contribute their concatenated text.
        Return If(n Is Nothing, Standard, n.InnerText)
    End Function
End Module
