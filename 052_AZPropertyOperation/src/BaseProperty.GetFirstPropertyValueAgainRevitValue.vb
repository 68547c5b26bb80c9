' Fills a ParamProperty's Value from a Revit element, choosing the data source by the property's
' Name. Each recognised name reads one value: a parameter on the instance or on its type (fetched
' through the mDoc field), an installation measurement, or a result from PipeElemCommonClass.
' Lengths read as doubles are scaled by _millimeterFactor, and size strings are stripped of the
' "φ" and "D" markers. The size-annotation branch also writes to the property's ListStr. A name
' that matches no case yields an empty Value.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RaldaZa.Az3D.Base
Imports AzBase3D
Imports AzCommon3D
Imports AzRevitBase
Imports PeltaTia
Imports RevitLib

Partial Public Class BaseProperty
    '定义 Document 类型的字段 mDoc
    '毫米常量

    '此段代码将给定的要素 elem 和参数属性 paraProperty 转换为 Az3D.Base.ParamProperty 对象
    Private Function GetFirstPropertyValueAgainRevitValue(elem As Element, paraProperty As ParamProperty) As ParamProperty
        ' The same paraProperty reference is filled and returned, so the caller's object gets the
        ' new Value.
        Dim newParamProperty As ParamProperty = paraProperty
        Dim ParaName As String = paraProperty.Name
        ' Stays empty unless a case assigns it, and any unmatched name ends up as an empty Value.
        Dim FirstPropertyValue As String = String.Empty
        If String.IsNullOrEmpty(FirstPropertyValue) Then
            Select Case ParaName
                Case 基础本体.平面尺寸
                    ' Joins a parameter read from the element's type, a resource string and the
                    ' instance name into one text.
                    FirstPropertyValue = GetElemParameterString(mDoc.GetElement(elem.GetTypeId()), CType(-1002002, BuiltInParameter)) & ResourceStrings.Strings.ol99ukmDA(1106) & elem.Name
                Case 基础本体.族名称
                    FirstPropertyValue = GetParameter_AsStringOrAsValueString(elem, BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
                Case 基础本体.所在楼层
                    ' The level number comes first and the 楼层 suffix follows it.
                    FirstPropertyValue = GetElementLevelNumber(elem) & 基础本体.楼层
                Case 基础本体.族类型
                    FirstPropertyValue = GetParameter_AsStringOrAsValueString(mDoc.GetElement(elem.GetTypeId()), CType(-1010109, BuiltInParameter))
                Case 基础本体.族类型标记
                    FirstPropertyValue = GetElemParameterString(elem, CType(-1114240, BuiltInParameter))
                    ' The "φ" marker is removed so only the size text remains, e.g. "φ100" becomes
                    ' "100".
                    FirstPropertyValue = FirstPropertyValue.Replace("φ", "")
                Case 基础本体.系统类型 '系统类型
                    ' The parameter number is passed to this helper as text rather than cast to
                    ' BuiltInParameter.
                    FirstPropertyValue = GetParameterAsString(elem, CStr(-1140324))
                Case 基础本体.安装高度 '安装高度
                    ' Each installation case converts the helper's result to text with ToString,
                    ' whatever its type.
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.安装高度).ToString
                Case 基础本体.起点高度
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.起点高度).ToString
                Case 基础本体.终点高度
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.终点高度).ToString
                Case 基础本体.安装标高
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.安装标高).ToString
                Case 基础本体.起点标高
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.起点标高).ToString
                Case 基础本体.终点标高
                    FirstPropertyValue = GetInstallationParameter(elem, InstallationParameterType.终点标高).ToString
                Case 基础本体.类型
                    FirstPropertyValue = PipeElemCommonClass.PipeTypeCross(elem)
                Case SectionMark
                    FirstPropertyValue = GetElemParameterString(elem, CType(-1150430, BuiltInParameter))
                Case 基础本体.尺寸标注 '尺寸标注
                    Dim CircleRaduran As String = GetElemParameterValueString(elem, CType(-1150431, BuiltInParameter))
                    If Not String.IsNullOrEmpty(CircleRaduran) Then
                        ' Keeps only the numeric part found with the "φ" marker, and a result of
                        ' "0" leaves the value empty.
                        CircleRaduran = CStr(CommonClass.ToExtractNumber(CircleRaduran, "φ"))
                        If CircleRaduran <> "0" Then
                            ' Records each distinct extracted size in ListStr, e.g. "50,100" with
                            ' 80 becomes "50,100,80", and a repeated 100 leaves it unchanged.
                            Dim CircleRaduranList As List(Of String) = paraProperty.ListStr.Split(","c).ToList
                            If Not CircleRaduranList.Contains(CircleRaduran) Then CircleRaduranList.Add(CircleRaduran)
                            paraProperty.ListStr = String.Join(",", CircleRaduranList)
                            FirstPropertyValue = CircleRaduran
                        End If
                    End If
                Case 基础本体.半径
                    Dim radius As Double
                    ' The numeric radius parameter wins when the element has it, and the size
                    ' string is read only when it does not.
                    If String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1140225, BuiltInParameter)) IsNot Nothing Then
                        radius = elem.Parameter(CType(-1140225, BuiltInParameter)).AsDouble
                        ' AsDouble returns Revit internal units, so the factor turns them into
                        ' millimetres before the value becomes text.
                        FirstPropertyValue = CStr(radius * _millimeterFactor)
                    ElseIf String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1114240, BuiltInParameter)) IsNot Nothing Then
                        Dim SizeStr As String = elem.Parameter(CType(-1114240, BuiltInParameter)).AsString
                        Dim SizeWidth As String = ""
                        Dim sizeHeight As String = ""
                        Call PipeElemCommonClass.GetSizeWidthAndHeighOrDiameter(SizeStr, SizeWidth, sizeHeight)
                        ' Strips the diameter markers, e.g. a width part of "φ100" or "D100" gives
                        ' "100".
                        SizeWidth = SizeWidth.Replace("φ", "").Replace("D", "")
                        FirstPropertyValue = SizeWidth.Trim
                    End If
                Case 基础本体.直径
                    Dim radius As Double
                    ' The diameter follows the same order as the radius: first the numeric
                    ' parameter, then the first part of the size string.
                    If String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1140122, BuiltInParameter)) IsNot Nothing Then
                        radius = elem.Parameter(CType(-1140122, BuiltInParameter)).AsDouble
                        FirstPropertyValue = CStr(radius * _millimeterFactor)
                    ElseIf String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1114240, BuiltInParameter)) IsNot Nothing Then
                        Dim SizeStr As String = elem.Parameter(CType(-1114240, BuiltInParameter)).AsString
                        Dim SizeWidth As String = ""
                        Dim sizeHeight As String = ""
                        Call PipeElemCommonClass.GetSizeWidthAndHeighOrDiameter(SizeStr, SizeWidth, sizeHeight)
                        SizeWidth = SizeWidth.Replace("φ", "").Replace("D", "")
                        FirstPropertyValue = SizeWidth.Trim
                    End If
                Case 基础本体.宽度尺寸
                    Dim radius As Double
                    ' The width follows the same order, using a different numeric parameter.
                    If String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1114102, BuiltInParameter)) IsNot Nothing Then
                        radius = elem.Parameter(CType(-1114102, BuiltInParameter)).AsDouble
                        FirstPropertyValue = CStr(radius * _millimeterFactor)
                    ElseIf String.IsNullOrEmpty(FirstPropertyValue) AndAlso elem.Parameter(CType(-1114240, BuiltInParameter)) IsNot Nothing Then
                        Dim SizeStr As String = elem.Parameter(CType(-1114240, BuiltInParameter)).AsString
                        Dim SizeWidth As String = ""
                        Dim sizeHeight As String = ""
                        ' The two output slots are passed in the reverse order from the radius and
                        ' diameter cases, so SizeWidth here receives the helper's third argument.
                        Call PipeElemCommonClass.GetSizeWidthAndHeighOrDiameter(SizeStr, sizeHeight, SizeWidth)
                        SizeWidth = SizeWidth.Replace("φ", "").Replace("D", "")
                        FirstPropertyValue = SizeWidth.Trim
                    End If
                Case 基础本体.截面形状
                    ' 方形 is the default, and it changes to 圆形 only when the helper reports the
                    ' duct as circular.
                    FirstPropertyValue = 基础本体.方形
                    If PipeElemCommonClass.DuctIsCircular(elem, mDoc) Then
                        FirstPropertyValue = 基础本体.圆形
                    End If
                Case 基础本体.注释
                    ' Copies the instance comment parameter unchanged.
                    FirstPropertyValue = GetElemParameterString(elem, BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)
            End Select
        End If
        ' Value is overwritten on every call, including with an empty string when no case produced
        ' a value.
        newParamProperty.Value = FirstPropertyValue
        Return newParamProperty
    End Function

End Class
