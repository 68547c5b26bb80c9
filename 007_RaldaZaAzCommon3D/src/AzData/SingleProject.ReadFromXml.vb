Imports RaldaZa.AzBase3D

Namespace AzData
    Partial Public Class SingleProject
        ''' <summary>
        ''' 从工程文档的单项工程节点读取单项工程数据及其所有分项工程(WriteToXml 的逆操作)。
        ''' (The first commit lacks this method, which ProjectDocument.ReadFromXml calls; written from WriteToXml.)
        ''' </summary>
        ''' <param name="nodeData">ProjectSingle 节点</param>
        Protected Friend Overridable Sub ReadFromXml(nodeData As Xml.XmlElement)
            Dim digit As Byte
            If Byte.TryParse(nodeData.GetAttribute("CalcDigit"), digit) Then Me.CalcDigit = digit
            If Byte.TryParse(nodeData.GetAttribute("ConvertCalcDigit"), digit) Then Me.ConvertCalcDigit = digit
            ' Prices equal to the document's are inherited, not stored (WriteToXml writes the resolved value).
            Dim price As String = nodeData.GetAttribute("MaterialPrice")
            If Not String.IsNullOrEmpty(price) AndAlso price <> ProjectDocument.MaterialPrice Then Me.MaterialPrice = price
            price = nodeData.GetAttribute("MachineryPrice")
            If Not String.IsNullOrEmpty(price) AndAlso price <> ProjectDocument.MachineryPrice Then Me.MachineryPrice = price
            Dim groupLevel As AzPhysicalGroupLevel
            If [Enum].TryParse(nodeData.GetAttribute("DefaultGroupLevel"), groupLevel) Then Me.DefaultGroupLevel = groupLevel

            Dim nodeKindProjItem = TryCast(nodeData.SelectSingleNode("./ProjectKindItem"), Xml.XmlElement)
            If nodeKindProjItem Is Nothing Then Return
            For Each nodeKindProj As Xml.XmlElement In nodeKindProjItem.ChildNodes
                Dim speciality As AzSpecialityCategory
                If Not [Enum].TryParse(nodeKindProj.GetAttribute("SpecialityCategory"), speciality) Then Continue For
                Dim kindProjId As Byte
                Byte.TryParse(nodeKindProj.GetAttribute("ID"), kindProjId)
                Dim kindProj = AddKindProject(nodeKindProj.GetAttribute("Name"), speciality, kindProjId)
                kindProj.ReadFromXml(nodeKindProj)
            Next
        End Sub
    End Class
End Namespace
