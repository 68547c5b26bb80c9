Imports RebarEngine.Data
' XmlRebarData, the cut lengths (定尺长度, DataStructureLib.RebarConstClass.RebarDCCDFile): GjConfig\定尺长度.xml, laid
' out as the anchorage file beside it: root Describe; criterion; Params (a row, a bar type); Param Name (the bar-grade
' group), Caption (the row's bar type), default (the diameter range) and CD (the cut length).

Partial Public Class XmlRebarData
    ''' <summary>The cut-length file as records, in its order; without the file, an empty record.</summary>
    Public Shared Function GetXmlGjDCCDFileArrayCols() As XmlGjDCCDFileArrayCols
        Dim cols As New XmlGjDCCDFileArrayCols
        Dim doc As Xml.XmlDocument = GetXmlDocument(PubModule.CalDoc.SysPath & "GjConfig\" & DataStructureLib.RebarConstClass.RebarDCCDFile & ".xml")
        If doc Is Nothing Then Return cols
        cols.Describe = doc.DocumentElement.GetAttribute("Describe")
        For Each criterion As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("criterion")
            Dim col As New XmlGjDCCDFileArrayCol
            For Each params As Xml.XmlElement In criterion.GetElementsByTagName("Params")
                Dim arr As New XmlGjDCCDFileArray
                For Each param As Xml.XmlElement In params.GetElementsByTagName("Param")
                    arr.mlist.Add(New XmlGjDCCDFile With {.gjtype = param.GetAttribute("Name"), .caption = param.GetAttribute("Caption"),
                        .defaults = param.GetAttribute("default"), .CD = param.GetAttribute("CD")})
                Next
                col.mlist.Add(arr)
            Next
            cols.mlist.Add(col)
        Next
        Return cols
    End Function
End Class
