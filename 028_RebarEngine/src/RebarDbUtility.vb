Imports ProjectXmlAndImge
' RebarEngine.RebarDbUtility: the rebar settings that the engine keeps loaded, and the readers that join a settings
' file's defaults with the project database's changed values; absent from the tree, written from its callers
' (028 PubModule, 026's settings pages, 019, 031), with only the members they call.

Partial Public Class RebarDbUtility
    ''' <summary>梁支座设置: the supporting member types of each member type (SqlRebarData.GirderSupportCol).</summary>
    Public Shared SupportCol As New Collection
    ''' <summary>梁支座设置: the names each member type may go by (SqlRebarData.GirderSupportCol).</summary>
    Public Shared CanNameCol As New Collection
    ''' <summary>构件归类规则 (CategoryConverRuleClass.LoadCategoryConverTypeRules).</summary>
    Public Shared m_TypeRuleCol As New Collection

    ''' <summary>
    ''' 弯钩增加值表二: for each stirrup angle, its hook lengths (抗震, 非抗震, 受扭, in the file's order) as settings
    ''' named angle_caption_. The defaults are read from GjConfig\弯钩增加值表二.xml (root/criterion/Node caption = the
    ''' angle/Param caption, default, and type "list" with its choices in list); a value changed in the project
    ''' (ins_cpt_item_rebar_wghd) stands in its place. Without the file, no angle is given.
    ''' </summary>
    Public Shared Sub loadWGCD(ByVal wgValue As Dictionary(Of String, Collection))
        Dim doc As Xml.XmlDocument = New docConfigLib().loadXml(PubModule.CalDoc.SysPath & "GjConfig\弯钩增加值表二.xml")
        If doc Is Nothing Then Return
        Dim saved As Collection = SqlRebarData.GetWGCDLyCol()
        For Each node As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("Node")
            Dim angle As String = node.GetAttribute("caption")
            Dim col As Collection
            If wgValue.ContainsKey(angle) Then
                col = wgValue(angle)
            Else
                col = New Collection
                wgValue.Add(angle, col)
            End If
            For Each param As Xml.XmlElement In node.GetElementsByTagName("Param")
                Dim bhs As New BHSCtructure
                bhs.caption = param.GetAttribute("caption")
                bhs.name = angle & "_" & bhs.caption & "_"
                If col.Contains(bhs.name) Then Continue For
                bhs.DefaultValue = param.GetAttribute("default")
                bhs.typeValue = param.GetAttribute("type")
                bhs.ListValue = param.GetAttribute("list")
                If saved.Contains(bhs.name) Then
                    bhs.Value = saved(bhs.name).ToString
                    bhs.IsUpdate = bhs.Value <> bhs.DefaultValue
                Else
                    bhs.Value = bhs.DefaultValue
                End If
                col.Add(bhs, bhs.name)
            Next
        Next
    End Sub
End Class
