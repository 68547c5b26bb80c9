Imports ProjectXmlAndImge
Imports RebarEngine.Data
' XmlRebarData, the rebar standard (钢筋比重): its settings file GjConfig\钢筋比重.xml, laid out as 计算精度.xml beside
' it: Params Classify (the group) and Caption; Param Name (the diameter) and default (the value).

Partial Public Class XmlRebarData
    ''' <summary>
    ''' The defaults of the standard by group, in the file's order: for each group (keyed by its Classify) a
    ''' Collection of the defaults keyed by diameter. Without the file, an empty Collection.
    ''' </summary>
    Public Shared Function GetXmlGjProportionCol() As Collection
        Dim col As New Collection
        For Each data As GjbzData In ReadXmlGjProportion()
            If Not col.Contains(data.ClassiFy) Then col.Add(New Collection, data.ClassiFy)
            Dim group As Collection = col(data.ClassiFy)
            If Not group.Contains(data.Name) Then group.Add(data.DefultValue, data.Name)
        Next
        Return col
    End Function

    ''' <summary>The file's values (group, diameter, default) in its order; without the file, none.</summary>
    Friend Shared Function ReadXmlGjProportion() As List(Of GjbzData)
        Dim list As New List(Of GjbzData)
        Dim doc As Xml.XmlDocument = New docConfigLib().loadXml(PubModule.CalDoc.SysPath & "GjConfig\" & DataStructureLib.RebarConstClass.RebarProportionFile & ".xml")
        If doc Is Nothing Then Return list
        For Each params As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("Params")
            For Each param As Xml.XmlElement In params.GetElementsByTagName("Param")
                list.Add(New GjbzData With {.ClassiFy = params.GetAttribute("Classify"), .Name = param.GetAttribute("Name"),
                    .DefultValue = param.GetAttribute("default")})
            Next
        Next
        Return list
    End Function
End Class
