' Reads HostConfig.xml from the system path and builds a lookup. It maps each ConfigTypeDefault's
' Type attribute to a dictionary whose keys are semicolon-split TransValue arrays and whose values
' are that entry's default attribute. It returns Nothing when the file does not load.
Imports ProjectXmlAndImge
Imports RebarEngine
Imports System.Xml
Public Class XmlConfig
    Public Shared Function ConfigTypeXml() As Dictionary(Of String, Dictionary(Of String(), String))
        Dim configDict As New Dictionary(Of String, Dictionary(Of String(), String))
        Dim docCofig As New docConfigLib
        Dim path As String = CalDoc.SysPath & "\HostConfig.xml"
        Dim doc As XmlDocument = docCofig.loadXml(path)
        If doc Is Nothing Then
            Return Nothing
        End If
        Dim mainType As XmlNode = doc.SelectSingleNode("ConfigTypeXml")
        For Each pNode As XmlNode In mainType.SelectNodes("ConfigType")
            For Each childNode As XmlNode In pNode.SelectNodes("ConfigTypeDefault")
                Dim typeValue As String = childNode.Attributes("Type").Value
                Dim defaultValue As String = childNode.Attributes("default").Value
                ' The TypeArrayRebarName entry reads several Value children, each giving its own
                ' key array mapped to the shared default. Every other type takes a single
                ' TransValue from the entry itself.
                If typeValue = "TypeArrayRebarName" Then
                    Dim typeXmlDict As New Dictionary(Of String(), String)
                    For Each Node As XmlNode In childNode.SelectNodes("Value")
                        ' For example, a TransValue of "a;b" becomes the key {"a","b"}. Array keys
                        ' compare by reference, so equal contents never collide.
                        Dim arr As String() = Node.Attributes("TransValue").Value.Split(";"c)
                        typeXmlDict.Add(arr, defaultValue)
                    Next
                    ' A Type attribute that repeats across entries makes Add throw.
                    configDict.Add(typeValue, typeXmlDict)
                Else
                    Dim arr As String() = childNode.Attributes("TransValue").Value.Split(";"c)
                    Dim typeXmlDict As New Dictionary(Of String(), String)
                    typeXmlDict.Add(arr, defaultValue)
                    configDict.Add(typeValue, typeXmlDict)
                End If
            Next
        Next
        Return configDict
    End Function

End Class
