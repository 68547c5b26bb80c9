Imports ProjectXmlAndImge
Imports RebarEngine.Data
' RebarEngine.XmlRebarData: the rebar settings files under the system folder (SysPath\GjConfig), read as records;
' absent from the tree, written from its callers (026's settings pages), with only the members they call.

Partial Public Class XmlRebarData
    ''' <summary>
    ''' 搭接LlE表格 (GjConfig\搭接LlE表格.xml, laid out as the Ll table's file beside it): root Describe; criterion
    ''' Name (the seismic grade) and level; Params Name (the bar kind), bfl, bflvalue, Classify; Param Name, Caption,
    ''' default. Without the file, an empty record.
    ''' </summary>
    Public Shared Function GetXmlGjBaseAnchorFileArrayCols() As XmlGjBaseAnchorFileArrayCols
        Dim cols As New XmlGjBaseAnchorFileArrayCols
        Dim doc As Xml.XmlDocument = New docConfigLib().loadXml(PubModule.CalDoc.SysPath & "GjConfig\搭接LlE表格.xml")
        If doc Is Nothing Then Return cols
        cols.Describe = doc.DocumentElement.GetAttribute("Describe")
        For Each criterion As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("criterion")
            Dim col As New XmlGjBaseAnchorFileArrayCol With {.Name = criterion.GetAttribute("Name"), .level = criterion.GetAttribute("level")}
            For Each params As Xml.XmlElement In criterion.GetElementsByTagName("Params")
                Dim arr As New XmlGjBaseAnchorFileArray With {.Name = params.GetAttribute("Name"), .bfl = params.GetAttribute("bfl"),
                    .bflValue = params.GetAttribute("bflvalue"), .Classify = params.GetAttribute("Classify")}
                For Each param As Xml.XmlElement In params.GetElementsByTagName("Param")
                    arr.mlist.Add(New XmlGjBaseAnchorFile With {.Name = param.GetAttribute("Name"), .Caption = param.GetAttribute("Caption"),
                        .defaults = param.GetAttribute("default")})
                Next
                col.mlist.Add(arr)
            Next
            cols.mlist.Add(col)
        Next
        Return cols
    End Function

    ''' <summary>
    ''' 计算精度 (GjConfig\计算精度.xml): for each member class (Params Caption: 柱, 剪力墙, 框架梁 …) its settings by key
    ''' (Param Name = the key, Caption, default, Describe), in the file's order. Without the file, an empty dictionary.
    ''' </summary>
    Public Shared Function LoadCalculationAccuracy() As Dictionary(Of String, Dictionary(Of String, CalcAccuracyClass))
        Dim dic As New Dictionary(Of String, Dictionary(Of String, CalcAccuracyClass))
        Dim doc As Xml.XmlDocument = New docConfigLib().loadXml(PubModule.CalDoc.SysPath & "GjConfig\计算精度.xml")
        If doc Is Nothing Then Return dic
        For Each params As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("Params")
            Dim classify As String = params.GetAttribute("Caption")
            If Not dic.ContainsKey(classify) Then dic.Add(classify, New Dictionary(Of String, CalcAccuracyClass))
            Dim settings As Dictionary(Of String, CalcAccuracyClass) = dic(classify)
            For Each param As Xml.XmlElement In params.GetElementsByTagName("Param")
                Dim key As String = param.GetAttribute("Name")
                If settings.ContainsKey(key) Then Continue For
                settings.Add(key, New CalcAccuracyClass With {.key = key, .caption = param.GetAttribute("Caption"),
                    .value = param.GetAttribute("default"), .describe = param.GetAttribute("Describe")})
            Next
        Next
        Return dic
    End Function
End Class
