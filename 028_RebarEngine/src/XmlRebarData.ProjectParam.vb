Imports ProjectXmlAndImge
Imports RebarEngine.Data
' XmlRebarData, the rebar parameters (钢筋参数, DataStructureLib.RebarConstClass.RebarProjectParam): the file
' GjConfig\钢筋参数.xml, each parameter a Param element (Name, Caption, List, default, check, Type, explain, as
' DataStructureLib.RebarProperty holds them); and the other XML files that the rebar parts read through the engine.

Partial Public Class XmlRebarData
    ''' <summary>The rebar parameters of GjConfig\钢筋参数.xml; without the file, none.</summary>
    Public Shared Function GetXmlGjProjectParamArray() As XmlGjProjectParamArray
        Dim array As New XmlGjProjectParamArray
        Dim doc As Xml.XmlDocument = GetXmlDocument(PubModule.CalDoc.SysPath & "GjConfig\" & DataStructureLib.RebarConstClass.RebarProjectParam & ".xml")
        If doc Is Nothing Then Return array
        For Each param As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("Param")
            array.Add(New DataStructureLib.RebarProperty With {.Name = param.GetAttribute("Name"), .Caption = param.GetAttribute("Caption"),
                .List = param.GetAttribute("List"), .defVlaue = param.GetAttribute("default"), .check = param.GetAttribute("check"),
                .Type = param.GetAttribute("Type"), .explain = param.GetAttribute("explain")})
        Next
        Return array
    End Function

    ''' <summary>An XML file of the system folder as the settings files are read (docConfigLib); Nothing without it.</summary>
    Public Shared Function GetXmlDocument(ByVal path As String) As Xml.XmlDocument
        Return New docConfigLib().loadXml(path)
    End Function
End Class
