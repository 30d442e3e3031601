Imports System.Xml

''' <summary>Reading values out of the XML that the servers and settings hand over.</summary>
Public Module modXmlUtils

    ''' <summary>The text of the node or attribute that sXPath selects under oNode, or sDefault where there is none.</summary>
    Public Function GetXMLValue(ByVal oNode As XmlNode, ByVal sXPath As String, ByVal sDefault As String) As String
        Dim oValue As XmlNode = oNode.SelectSingleNode(sXPath)
        If oValue Is Nothing Then Return sDefault
        Return oValue.InnerText
    End Function

End Module
