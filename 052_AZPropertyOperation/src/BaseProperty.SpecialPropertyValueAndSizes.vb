' Computes the value of parameter properties that are derived rather than read directly, by
' switching on the property's Chinese name inside GetSpecialPropertyValue. Many branches look up
' sibling properties of the same ParamType by name and combine them. Others call helpers:
' GetLoopModel resolves a circuit ID against the electrical, plumbing or HVAC system manager of
' mProjectDocment3D, while GetCombinedSize and GetInsulationThickness switch on the ParamType's
' own name. The computed value is written back onto the property, which is then returned.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D
Imports RaldaZa.AzCommon3D.AzCall
Imports RaldaZa.AzCommon3D.AzData

Imports Autodesk.Revit.DB
Imports RaldaZa.AzBase3D

Partial Public Class BaseProperty

    ''' <summary>
    ''' 获取指定类型的参数
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="paraProperty"></param>
    ''' <param name="parType"></param>
    ''' <returns></returns>
    Private Function GetSpecialPropertyValue(elem As Element, paraProperty As RaldaZa.Az3D.Base.ParamProperty, parType As RaldaZa.Az3D.Base.ParamType) As RaldaZa.Az3D.Base.ParamProperty
        ' Every branch only sets value; it is assigned to paramPropertyClone.Value once after the
        ' Select, and that object is returned.
        Dim paramPropertyClone = paraProperty
        Dim value As String = String.Empty

        Select Case paramPropertyClone.Name
            Case "回路"
                ' First throws if the type has no 回路集合 property. The 支线集合 value is passed as
                ' GetLoopModel's specName, so it must be one of the names that method switches on,
                ' or the 强电 fallback model is used.
                Dim tagValueList = parType.ParamPropertyList.First(Function(c) (c.Name = "回路集合")).Value
                Dim loopValue = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "支线集合")).Value
                Dim pdtL = GetLoopModel(tagValueList, loopValue)
                value = pdtL.LoopName
            Case "系统类型"
                ' Same lookup as 回路, but keeps the system type (the enum's integer value as text)
                ' instead of the loop name.
                Dim tagValueList = parType.ParamPropertyList.First(Function(c) (c.Name = "回路集合")).Value
                Dim loopValue = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "支线集合")).Value
                Dim pdtL = GetLoopModel(tagValueList, loopValue)
                value = pdtL.SystemType
            Case "管道DE"
                value = GetPipeDE(elem, parType)
            Case "壁厚"
                value = GetWallThickness(elem, parType)
            Case "连接方式"
                value = GetConnectionMethod(elem, parType)
            Case "管道DN"
                value = GetPipeDN(elem, parType)
            Case "配件类型"
                value = GetAccessoriesType(elem, parType)
            Case "材质"
                value = GetMaterial(elem, parType)
            Case "规格"
                value = GetSpecification(elem, parType)
            Case "下层开孔"
                ' Derives the opening type from the 规格 text by substring. The first keyword
                ' matched in this order wins, so a spec containing both KBG and PVC yields KBG. No
                ' match leaves value empty.
                Dim specConduit = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "规格"))
                If specConduit IsNot Nothing Then
                    Dim temp As String = specConduit.Value
                    If temp.Contains("KBG") Then
                        value = "KBG"
                    ElseIf temp.Contains("JDG") Then
                        value = "JDG"
                    ElseIf temp.Contains("PVC") Then
                        value = "PVC"
                    ElseIf temp.Contains("MCCB") Then
                        value = "MCCB"
                    ElseIf temp.Contains("槽盒") Then
                        value = "槽盒"
                    End If
                End If
            Case "保温厚度"
                value = GetInsulationThickness(elem, parType)
            Case "桥架高度"
                value = paraProperty.DefaultValue
            Case "布管方式"
                value = GetCombinedSize(elem, parType)
            Case "同配置宽"
                value = mProjectDocment3D.ProjectInfo.Width
            Case "同配置成层"
                value = mProjectDocment3D.ProjectInfo.Level
            Case "净高"
                Dim specConduit = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "安装高度"))
                Dim specChild = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "保温厚度"))
                Dim specWaterDiameter = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "用水器具DN（mm）"))
                Dim specAanalysis = parType.ParamPropertyList.FirstOrDefault(Function(c) (c.Name = "是否续算"))
                If specConduit IsNot Nothing AndAlso specChild IsNot Nothing Then
                    ' The summed branch runs only when 是否续算 is absent or not 是, and both height
                    ' and thickness have text. Otherwise the fixture DN is used instead.
                    If (specAanalysis Is Nothing OrElse specAanalysis.Value <> "是") AndAlso Not String.IsNullOrEmpty(specConduit.Value) AndAlso Not String.IsNullOrEmpty(specChild.Value) Then
                        Dim hightValue As Double = 0
                        Dim thickValue As Double = 0
                        Double.TryParse(specConduit.Value, hightValue)
                        Double.TryParse(specChild.Value, thickValue)
                        ' Example: 安装高度 3.0 and 保温厚度 0.05 give (3.0 + 0.05) * 2 = 6.1, stored as
                        ' the string "6.1". Unparsable text counts as 0.
                        value = (hightValue + thickValue) * 2
                        ' Side effect on the shared ParamType: when 是否续算 is explicitly 否, the
                        ' sibling DN property is reset to 0.
                        If specWaterDiameter IsNot Nothing AndAlso specAanalysis IsNot Nothing AndAlso specAanalysis.Value = "否" Then specWaterDiameter.Value = 0
                    Else
                        If specWaterDiameter IsNot Nothing Then
                            Dim waterDiameter As Double = 0
                            Double.TryParse(specWaterDiameter.Value, waterDiameter)
                            ' Uses circumference from diameter, rounded by CInt; for example, DN
                            ' 20 gives 20 * π ≈ 62.83, stored as 63.
                            value = CInt(waterDiameter * Math.PI)
                            ' Zeroes the height and thickness properties on the ParamType, so only
                            ' the DN-based result remains meaningful.
                            If specConduit IsNot Nothing Then specConduit.Value = 0
                            If specChild IsNot Nothing Then specChild.Value = 0
                        End If
                    End If
                Else
                    ' Reached when the height or thickness property is missing entirely; unlike
                    ' the branch above, nothing is zeroed here.
                    If specWaterDiameter IsNot Nothing Then
                        Dim waterDiameter As Double = 0
                        Double.TryParse(specWaterDiameter.Value, waterDiameter)
                        value = CInt(waterDiameter * Math.PI)
                    End If
                End If
            Case Else
                ' Unlisted names fall back to the property's default and stay empty when it has
                ' none.
                If Not String.IsNullOrEmpty(paramPropertyClone.DefaultValue) Then
                    value = paramPropertyClone.DefaultValue
                End If
        End Select
        ' Quantity-tagged properties never end up empty, because an empty result becomes "0".
        If paramPropertyClone.NumTag = "数量" AndAlso String.IsNullOrEmpty(value) Then
            value = 0
        Else
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
            End If
        End If
        paramPropertyClone.Value = value
        Return paramPropertyClone
    End Function

    ''' <summary>
    ''' 获取给定属性的对应回路信息
    ''' </summary>
    ''' <param name="propValue">回路汇总信息</param>
    ''' <param name="specName">规格名称+支路集合</param>
    ''' <returns></returns>
    Public Function GetLoopModel(propValue As String, specName As String) As LoopInfoMode
        Dim returnValue As LoopInfoMode = Nothing
        If Not String.IsNullOrEmpty(propValue) Then
            Dim pdL As AzSystemBase = Nothing
            ' specName picks which discipline's system manager resolves propValue as an ID. The
            ' result is accepted only when it is that discipline's system class.
            Select Case specName
                Case "专业", "系统类型", "回路"
                    pdL = mProjectDocment3D.ElecSystemManager.GetDataByID(propValue)
                    If pdL IsNot Nothing AndAlso TypeOf pdL Is ElectricProjectSystem Then
                        ' Speciality and system type are stored as their integer enum values in
                        ' string form, the system name becomes the loop name, and the ID is kept
                        ' as text.
                        returnValue = New LoopInfoMode(CStr(CInt(pdL.SpecialityType)), CStr(CInt(pdL.SystemType)), pdL.Name, CStr(pdL.ID))
                    End If
                Case "水专业", "水系统类型", "水回路"
                    pdL = mProjectDocment3D.PlumSystemManager.GetDataByID(propValue)
                    If pdL IsNot Nothing AndAlso TypeOf pdL Is PlumbingProjectSystem Then
                        returnValue = New LoopInfoMode(CStr(CInt(pdL.SpecialityType)), CStr(CInt(pdL.SystemType)), pdL.Name, CStr(pdL.ID))
                    End If
                Case "风专业", "风系统类型", "风回路"
                    pdL = mProjectDocment3D.HvacSystemManager.GetDataByID(propValue)
                    If pdL IsNot Nothing AndAlso TypeOf pdL Is HvacProjectSystem Then
                        returnValue = New LoopInfoMode(CStr(CInt(pdL.SpecialityType)), CStr(CInt(pdL.SystemType)), pdL.Name, CStr(pdL.ID))
                    End If
            End Select
        End If
        ' An empty ID, an unrecognised specName, an unknown ID or a mismatched system class all
        ' end here. Callers therefore always get a non-null model, which defaults to 强电 with an
        ' empty loop name.
        If returnValue Is Nothing Then
            returnValue = New LoopInfoMode With {.SystemType = "强电", .LoopName = ""}
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the total number of end plates for 桥架外露配件 types; any other type name gives 0.
    ''' </summary>
    Private Function GetCombinedSize(elem As Element, parType As RaldaZa.Az3D.Base.ParamType) As Integer
        Dim value As Integer = 0
        Select Case parType.Name
            Case "桥架外露配件"
                Dim specBeginNB = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "始端横板").Value
                Dim specEndNB = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "末端横板").Value
                Dim beginNum = 0, endNum = 0
                ' Strips the 个 unit and spaces before parsing, so "2个" and "3 个" give 2 + 3 = 5.
                ' Unparsable text counts as 0.
                Integer.TryParse(specEndNB.Replace("个", "").Trim, endNum)
                Integer.TryParse(specBeginNB.Replace("个", "").Trim, beginNum)
                value = beginNum + endNum
        End Select
        Return value
    End Function

    ''' <summary>
    ''' 获取设置的保温厚度
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="parType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetInsulationThickness(elem As Element, parType As RaldaZa.Az3D.Base.ParamType) As Integer
        Dim value As Integer = 0
        ' The thickness rule depends on the ParamType's name; any other name returns 0.
        Select Case parType.Name
            Case "风管及其附件保温"
                Dim specAirInsulate = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "是否保温")
                Dim specAirConstruction = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "风管风道保温标准")
                Dim specDefault = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "保温厚度")
                Dim sysType As AzSystemType = Nothing
                ' If 是否保温 does not parse as an AzSystemType name or number, sysType keeps its zero
                ' default.
                [Enum].TryParse(specAirInsulate.Value, sysType)

                If DirectCast(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.ConduitInsulateThickness IsNot Nothing Then
                    ' Looks up the thickness in the project's calculation table by system type and
                    ' the numeric 风管风道保温标准 value. CDbl throws if that text is not numeric.
                    value = DirectCast(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.ConduitInsulateThickness.GetThickness(sysType, CDbl(specAirConstruction.Value))
                End If
                ' A zero from the table, or the absence of a table, falls back to the 保温厚度
                ' property's default.
                If value = 0 Then Integer.TryParse(specDefault.DefaultValue, value)
            Case "管道及其附件保温"
                Dim specChooseFm = parType.ParamPropertyList.FirstOrDefault(Function(c) c.Name = "保温标准")
                ' For pipes, one project-wide thickness is used whenever calculation parameters
                ' exist. The 保温标准 default is parsed only when they do not.
                If DirectCast(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter IsNot Nothing Then
                    value = DirectCast(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.AirDuctInsulateThickness
                Else
                    Integer.TryParse(specChooseFm.DefaultValue, value)
                End If
        End Select
        Return value
    End Function

End Class
