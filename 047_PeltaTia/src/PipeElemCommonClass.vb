' Gathers shared static helpers for Revit MEP elements. They read pipe and duct sizes from
' parameters, classify fittings, find the elements joined through connectors, and do the line
' geometry used to locate fitting centres and bend lengths. Size getters either parse display text
' through RemoveNotNumber or multiply internal feet by the shared HaoMi factor, so changing HaoMi
' changes every converted length. GetElementXYZ is the common source of connector points, and
' GetLineModel, PipeType, GeometryParallelLine and the SamePointXYZ overloads build on it. The
' connector walks repeat one pattern for family instances, pipes, ducts, conduits and cable trays,
' and differ mainly in which neighbour connectors they skip. IntersectionPt chains the geometry
' helpers: it gathers centrelines, WithThePlaneLine projects them onto a plane, and
' XYZFocalPointLine intersects them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing

''' <summary>
''' 管道构件通用方法类
''' </summary>
Public Class PipeElemCommonClass
    ''' <summary>
    ''' 尺寸毫米
    ''' </summary>
    Public Shared HaoMi As Double = 304.8

    ''' <summary>
    ''' 获取管道宽度
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeWide(ByVal elem As Element) As Double
        ' Reads the width from the parameter's display text rather than its raw value, so the
        ' number is in whatever length unit the project displays. RemoveNotNumber strips ASCII
        ' letters and spaces before parsing. Example: "300 mm" becomes "300" and yields 300. A
        ' missing parameter, or text that still fails to parse, gives 0.
        Dim wide As Double = 0
        If Not elem.Parameter(BuiltInParameter.RBS_CURVE_WIDTH_PARAM) Is Nothing Then
            Dim str As String = elem.Parameter(BuiltInParameter.RBS_CURVE_WIDTH_PARAM).AsValueString
            wide = RemoveNotNumber(str)
        End If
        Return wide
    End Function
    ''' <summary>
    ''' 获取管道高度
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeHeight(ByVal elem As Element) As Double
        ' Same route as PipeWide but for the height parameter: display text, letters and spaces
        ' removed, then parsed. The result is 0 when the parameter is absent or its text does not
        ' parse, and the unit follows the project's display settings.
        Dim wide As Double = 0
        If Not elem.Parameter(BuiltInParameter.RBS_CURVE_HEIGHT_PARAM) Is Nothing Then
            Dim str As String = elem.Parameter(BuiltInParameter.RBS_CURVE_HEIGHT_PARAM).AsValueString
            wide = RemoveNotNumber(str)
        End If
        Return wide
    End Function

    ''' <summary>
    ''' 获取管道直径
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeDiameter(ByVal elem As Element) As Double
        Dim diameter As Double = 0
        ' The diameter is found through RevitCommonClass.GetElemParameter under the name "直径"
        ' rather than a built-in parameter, so the result depends on that name being present on
        ' the element. The lookup runs twice, once for the Nothing test and once to read the
        ' display text. No match gives 0.
        If Not RevitCommonClass.GetElemParameter(elem, "直径") Is Nothing Then
            Dim str As String = RevitCommonClass.GetElemParameter(elem, "直径").AsValueString
            diameter = RemoveNotNumber(str)
        End If
        Return diameter
    End Function

    ''' <summary>
    ''' 获取管道外直径
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeOuterDiameter(ByVal elem As Element) As Double
        Dim outerDiameter As Double = 0
        ' Unlike the width, height and inner-diameter getters, this reads the raw internal value,
        ' which Revit stores in decimal feet, and scales it by HaoMi. The result is therefore
        ' millimetres whatever the display units are. Example: 0.5 ft × 304.8 = 152.4.
        If Not elem.Parameter(BuiltInParameter.RBS_PIPE_OUTER_DIAMETER) Is Nothing Then
            outerDiameter = elem.Parameter(BuiltInParameter.RBS_PIPE_OUTER_DIAMETER).AsDouble
            outerDiameter = outerDiameter * HaoMi
        End If
        Return outerDiameter
    End Function

    ''' <summary>
    ''' 获取管道内直径
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeInnerDiameter(ByVal elem As Element) As Double
        Dim innerDiameter As Double = 0
        If Not elem.Parameter(BuiltInParameter.RBS_PIPE_INNER_DIAM_PARAM) Is Nothing Then
            ' The inner diameter takes the display-string route again, so its unit follows the
            ' project display settings, whereas PipeOuterDiameter converts the internal feet value
            ' with HaoMi.
            Dim str As String = elem.Parameter(BuiltInParameter.RBS_PIPE_INNER_DIAM_PARAM).AsValueString
            innerDiameter = RemoveNotNumber(str)
        End If
        Return innerDiameter
    End Function

    ''' <summary>
    ''' 获取管道大小
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeSize(ByVal elem As Element) As String
        Dim size As String = ""
        ' Returns the raw text of the "大小" parameter without parsing, so callers get the size
        ' string as stored. An element without that parameter gives the empty string.
        If Not RevitCommonClass.GetElemParameter(elem, "大小") Is Nothing Then
            size = RevitCommonClass.GetElemParameter(elem, "大小").AsString
        End If
        Return size
    End Function

    ''' <summary>
    ''' 获取管道长度
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeLength(ByVal elem As Element) As Double
        Dim length As Double = 0
        ' The built-in curve length is preferred and is read as display text. Elements without it
        ' fall back to the straight line between their first two connector points, converted from
        ' feet with HaoMi. The first branch therefore follows the display units while the fallback
        ' is in millimetres.
        If Not elem.Parameter(BuiltInParameter.CURVE_ELEM_LENGTH) Is Nothing Then
            Dim str As String = elem.Parameter(BuiltInParameter.CURVE_ELEM_LENGTH).AsValueString
            length = RemoveNotNumber(str)
        Else
            ' GetLineModel returns Nothing unless GetElementXYZ finds exactly two points, so an
            ' element reporting three or four points keeps length 0 here.
            Dim modelLine As Line = GetLineModel(elem)
            If Not modelLine Is Nothing Then
                length = modelLine.Length * HaoMi
            End If
        End If
        Return length
    End Function

    ''' <summary>
    ''' 获取管道坡度,默认为0
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeSlope(ByVal elem As Element) As Double
        Dim slope As Double = 0
        ' Slope is read as the raw double of the "坡度" parameter with no unit conversion. It is 0
        ' both when the parameter is missing and when the run is flat, and PipeType and
        ' PipeTypeCross treat the two cases alike.
        If Not RevitCommonClass.GetElemParameter(elem, "坡度") Is Nothing Then
            slope = RevitCommonClass.GetElemParameter(elem, "坡度").AsDouble
        End If
        Return slope
    End Function

    ''' <summary>
    ''' 获取管道方向
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeType(ByVal elem As Element) As String
        ' Starts from "竖" and replaces it only when the slope reads exactly 0 and the first two
        ' connector points fit one of the patterns below. Coordinates are in feet: a difference
        ' below 0.0001 counts as equal, and one above 0.1 counts as clearly different.
        Dim str As String = "竖"
        If PipeSlope(elem) = 0 Then
            Try
                ' Indexing xyzList(0) and (1) throws when fewer than two points exist, and the
                ' empty Catch turns that into the default "竖".
                Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
                Dim xyz1 As XYZ = xyzList(0)
                Dim xyz2 As XYZ = xyzList(1)
                ' Case 1: X and Y match and Z differs by more than 0.1 ft, which means the run
                ' goes along Z; it is labelled "横H". Example: (0,0,0) to (0,0,3) gives "横H".
                If (Math.Abs(xyz1.X - xyz2.X) < 0.0001) And (Math.Abs(xyz1.Y - xyz2.Y) < 0.0001) _
                    And (Math.Abs(xyz1.Z - xyz2.Z) > 0.1) Then
                    str = "横H"
                ElseIf (Math.Abs(xyz1.X - xyz2.X) > 0.1) And (Math.Abs(xyz1.Y - xyz2.Y) < 0.0001) _
                    And (Math.Abs(xyz1.Z - xyz2.Z) < 0.0001) Then
                    ' Case 2: a run along X with Y and Z unchanged, e.g. (5,0,1) to (0,0,1), gives
                    ' "横L".
                    str = "横L"
                ElseIf (Math.Abs(xyz1.X - xyz2.X) < 0.0001) And (Math.Abs(xyz1.Z - xyz2.Z) < 0.0001) Then
                    ' Case 3 tests only equal X and equal Z, so a run along Y, e.g. (0,0,1) to
                    ' (0,4,1), also gives "横L". A diagonal such as (0,0,0) to (1,1,0) matches no
                    ' case and keeps "竖".
                    str = "横L"
                End If
            Catch ex As Exception

            End Try
        End If
        Return str
    End Function
    ''' <summary>
    ''' 获取管道方向
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeTypeCross(ByVal elem As Element) As String
        ' Mirror of PipeType with "横L" as the default. Only a run along Z (same X and Y, Z
        ' differing by over 0.1 ft) changes the result, here to "竖"; the other two branches assign
        ' the value that is already there. A non-zero slope or a caught exception keeps "横L".
        Dim str As String = "横L"
        If PipeSlope(elem) = 0 Then
            Try
                Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
                Dim xyz1 As XYZ = xyzList(0)
                Dim xyz2 As XYZ = xyzList(1)
                If (Math.Abs(xyz1.X - xyz2.X) < 0.0001) And (Math.Abs(xyz1.Y - xyz2.Y) < 0.0001) _
                    And (Math.Abs(xyz1.Z - xyz2.Z) > 0.1) Then
                    str = "竖"
                ElseIf (Math.Abs(xyz1.X - xyz2.X) > 0.1) And (Math.Abs(xyz1.Y - xyz2.Y) < 0.0001) _
                    And (Math.Abs(xyz1.Z - xyz2.Z) < 0.0001) Then
                    str = "横L"
                ElseIf (Math.Abs(xyz1.X - xyz2.X) < 0.0001) And (Math.Abs(xyz1.Z - xyz2.Z) < 0.0001) Then
                    str = "横L"
                End If
            Catch ex As Exception

            End Try
        End If
        Return str
    End Function

    ''' <summary>
    ''' 获取连接管道末端堵头数量
    ''' </summary>
    ''' <param name="elem">元素</param>
    Public Shared Function PipeDrainPlug(ByVal elem As Element) As Integer
        Dim result As Integer = 0
        ' Neighbours come from ConnectorElements under that method's per-type skipping rules. Each
        ' neighbour whose size parameter splits into exactly one size counts as one plug. For
        ' example, a neighbour reading "50" counts and one reading "50-50" does not. A neighbour
        ' without the parameter is ignored.
        Dim connElemList As List(Of Element) = ConnectorElements(elem)

        For Each conE As Element In connElemList
            If Not Nothing Is conE.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM) Then
                Dim sizeStr As String = conE.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM).AsString
                ' ContactSizeCount picks the separator ("-", "x", "×" or "X") present in the text
                ' and counts the non-empty pieces.
                Dim count As Integer = ContactSizeCount(sizeStr)
                If count = 1 Then
                    result += 1

                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 获取价格中用到的“直径”+（宽*长）+ 长度 字符
    ''' </summary>
    ''' <param name="eleName">直径名称、宽高名称、长度名称</param>
    ''' <param name="valLength">字符值</param>
    Public Shared Function GetBZGs(ByVal eleName As String, ByVal valLength As String) As String
        ' Formats one term of a price description. With no name the value passes through
        ' unchanged; otherwise it becomes name(value). Example: ("DN", "100") gives "DN(100)".
        If String.IsNullOrEmpty(eleName) Then Return valLength.ToString
        Return String.Format("{0}({1})", eleName, valLength)
    End Function
    ''' <summary>
    ''' 获取价格中用到的“直径”+（宽*长）+ 长度 字符，并转化为m
    ''' </summary>
    ''' <param name="eleName">直径名称、宽高名称、长度名称</param>
    ''' <param name="valLength">字符值</param>
    Public Shared Function GetBZGsToM(ByVal eleName As String, ByVal valLength As String) As String
        ' Parses the value with the current culture and treats a failed parse as 0, then divides
        ' by 1000 before formatting. So "1500" with name "L" becomes "L(1.5)", and "abc" becomes
        ' "0" or "L(0)".
        Dim tempIng As Double = 0
        Double.TryParse(valLength, tempIng)
        tempIng = tempIng / 1000
        If String.IsNullOrEmpty(eleName) Then Return tempIng.ToString
        Return String.Format("{0}({1})", eleName, tempIng)
    End Function
    ''' <summary>
    ''' 获取价格中用到的“直径”+（宽*长）+ 长度 字符
    ''' </summary>
    ''' <param name="JsBzStr">结果遗传函数</param>
    ''' <param name="eleName">直径名称、宽高名称、长度名称</param>
    ''' <param name="valLength">字符值</param>
    Public Shared Sub GetBZGs(ByRef JsBzStr As String, ByVal eleName As String, ByVal valLength As Double, Optional ByVal isDw As Boolean = True, Optional ByVal ws As Integer = 3)
        ' Appends one term to the running description held by the caller through ByRef. The value
        ' is optionally divided by 1000 and rounded to ws decimals; Math.Round uses banker's
        ' rounding by default. It is wrapped as name(value) when a name is given and joined to
        ' earlier terms with "+".
        Dim temIngStr As String = ""
        If isDw Then
            valLength = Math.Round(valLength / 1000, ws)
        End If
        If String.IsNullOrEmpty(eleName) Then
            temIngStr = valLength.ToString
        Else
            temIngStr = String.Format("{0}({1})", eleName, valLength)
        End If

        ' Worked sequence: starting from "", a call with ("L", 1234.5678) stores "L(1.235)". A
        ' following call with ("", 500) turns it into "L(1.235)+0.5". Passing isDw False skips
        ' both the division and the rounding.
        If String.IsNullOrEmpty(JsBzStr) Then
            JsBzStr = temIngStr
        Else
            JsBzStr = String.Format("{0}+{1}", JsBzStr, temIngStr)
        End If
    End Sub

    ''' <summary>
    ''' Returns a numeric fitting code: 0 unknown, 1 elbow, 2 tee, 3 cross, 4 transition, 5 union, 6
    ''' tap. An element without the RBS_REFERENCE_FREE_SYSTEM_ENUM parameter stays 0 before any
    ''' other test. A known part type decides directly, and only an Undefined part type falls back
    ''' to counting the sizes in that parameter's text.
    ''' </summary>
    Public Shared Function IsExtensionType(ByVal ele As Element) As Integer
        Dim type As Integer = 0
        If Not ele.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM) Is Nothing Then
            Dim eleSize As String = ele.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM).AsString
            Dim parTypeEn As PartType = GetMEPModelPartType(ele)
            ' Part types not listed in the Select, for example a cap, leave the code at 0 and do
            ' not reach the size fallback.
            If parTypeEn <> PartType.Undefined Then
                Select Case parTypeEn
                    Case PartType.Elbow
                        type = 1

                    Case PartType.Tee
                        type = 2
                    Case PartType.Cross
                        type = 3
                    Case PartType.Transition
                        type = 4
                    Case PartType.Union
                        type = 5
                    Case PartType.TapAdjustable, PartType.TapPerpendicular
                        type = 6
                End Select
            Else
                ' Fallback for families without a mechanical-fitting part type. Two sizes mean
                ' elbow when a "半径" or "弯曲半径" parameter exists; otherwise equal sizes give tee
                ' (code 2) and different sizes give union (code 5). Three sizes mean tee and four
                ' mean cross. Example: "100-50" without a radius parameter has count 2 and
                ' ContactSizeDetermine 2, giving 5.
                Dim coutsize As Integer = ContactSizeCount(eleSize)
                If coutsize = 2 Then
                    If Not RevitCommonClass.GetElemParameter(ele, "半径") Is Nothing OrElse Not RevitCommonClass.GetElemParameter(ele, "弯曲半径") Is Nothing Then
                        type = 1
                    Else
                        ' ContactSizeDetermine splits only on "-", so a two-part "100x50" string
                        ' is a single piece there, returns 1, and produces code 2 here.
                        If ContactSizeDetermine(eleSize) = 1 Then
                            type = 2
                        Else
                            type = 5
                        End If
                    End If
                ElseIf coutsize = 3 Then
                    type = 2
                ElseIf coutsize = 4 Then
                    type = 3
                End If
            End If
        End If
        Return type
    End Function

    ''' <summary>
    ''' 类型
    ''' </summary>
    ''' <param name="ele">构件</param>
    Public Shared Function IsComponentType(ByVal ele As Element) As ComponentTypeEnunm
        ' Enum counterpart of IsExtensionType with a location test first. Without the
        ' RBS_REFERENCE_FREE_SYSTEM_ENUM parameter the result stays 未定义, and so does an element
        ' with neither a location curve nor a location point. Transition and union both map to
        ' 大小头, and the two tap kinds map to 接头.
        Dim type As ComponentTypeEnunm = ComponentTypeEnunm.未定义
        If Not ele.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM) Is Nothing Then
            Dim eleSize As String = ele.Parameter(BuiltInParameter.RBS_REFERENCE_FREE_SYSTEM_ENUM).AsString
            Dim parTypeEn As PartType = GetMEPModelPartType(ele)
            ' The location test runs before the part type, so any curve-placed element carrying
            ' the size parameter becomes 管类型 without its sizes being looked at.
            If IsLocationCurve(ele) Then
                type = ComponentTypeEnunm.管类型
            ElseIf IsLocationPoint(ele) Then
                If parTypeEn <> PartType.Undefined Then
                    Select Case parTypeEn
                        Case PartType.Elbow
                            type = ComponentTypeEnunm.弯头
                        Case PartType.Tee
                            type = ComponentTypeEnunm.三通
                        Case PartType.Cross
                            type = ComponentTypeEnunm.四通
                        Case PartType.Transition, PartType.Union
                            type = ComponentTypeEnunm.大小头
                        Case PartType.TapAdjustable, PartType.TapPerpendicular
                            type = ComponentTypeEnunm.接头
                    End Select
                Else
                    ' Two-size point elements are split three ways. Pipe or duct accessory
                    ' categories are 阀门. Otherwise a "半径" or "弯曲半径" parameter marks 弯头, and
                    ' failing that, equal sizes give 接头 and different sizes 大小头. This differs from
                    ' IsExtensionType, where equal sizes give the tee code.
                    Dim coutsize As Integer = ContactSizeCount(eleSize)
                    If coutsize = 2 Then
                        ' Category.Id.IntegerValue is compared with BuiltInCategory members, whose
                        ' underlying values are the negative built-in category ids, so the Case
                        ' list matches by integer value.
                        Select Case ele.Category.Id.IntegerValue

                            Case Autodesk.Revit.DB.BuiltInCategory.OST_PipeAccessory, Autodesk.Revit.DB.BuiltInCategory.OST_DuctAccessory
                                type = ComponentTypeEnunm.阀门
                                Exit Select
                            Case Else

                                If Not RevitCommonClass.GetElemParameter(ele, "半径") Is Nothing OrElse Not RevitCommonClass.GetElemParameter(ele, "弯曲半径") Is Nothing Then
                                    type = ComponentTypeEnunm.弯头
                                Else
                                    If ContactSizeDetermine(eleSize) = 1 Then
                                        type = ComponentTypeEnunm.接头
                                    Else
                                        type = ComponentTypeEnunm.大小头
                                    End If
                                End If
                        End Select
                    ElseIf coutsize = 3 Then
                        ' Three sizes mean 三通 and four mean 四通, whatever the category or radius
                        ' parameters.
                        type = ComponentTypeEnunm.三通
                    ElseIf coutsize = 4 Then
                        type = ComponentTypeEnunm.四通
                    End If
                End If
            End If
        End If
        Return type
    End Function

    ''' <summary>
    ''' 连接尺寸目前只能针对 x 比如 300X300x200 只有两种现象 即使不同也不代表是大小头 如果是大小头中间就会有 logo 比如50-100或者50/100 ，因为没有单位等
    ''' 所以基本只能判断三通和四通 逻辑是 如果只有一边则传入0 如果是两边的等于或者不等于 根据返回结果 1或者2 
    ''' 三通和四通 0或3
    ''' </summary>
    ''' <param name="sizeStr">接头的尺寸字符串</param>
    ''' <param name="number">连接数量 -1不考虑  0 判断两边是否相等 不相等 两边的数量不能大于0,只能单一边存在值的尺寸值 其他为多边 
    ''' 大于0为多边值不具备 X或-值等情况 ，针对 x=-判断更加明确 1=两边相同 2=两边不相同 
    ''' </param>
    ''' <returns>0=非异形件/1相同尺寸/2不相同尺寸/3多边存在异形 </returns>
    Public Shared Function ContactSizeDetermine(ByVal sizeStr As String, Optional ByVal number As Integer = 0) As Integer

        ' Splits on "-" only. Input made entirely of empty pieces (empty text or only dashes)
        ' returns 0. Otherwise, number 0 or a number equal to the piece count returns 1 when every
        ' piece is the same string and 2 when they differ, and any other number returns 3. The
        ' Distinct test runs over the unfiltered pieces, so empty pieces take part.
        Dim resultValue As Integer = 0
        Dim sizeList As List(Of String) = Split(sizeStr, "-").ToList()
        Dim sizeNewList = From item In sizeList Where item.Length > 0
        If sizeNewList.Count > 0 Then
            If number = 0 Then '严格限制规则，不延伸
                ' Examples with number 0: "50-50" gives 1 and "50-100" gives 2. "50-" also gives
                ' 2, because the trailing empty piece is distinct from "50".
                Return IIf(sizeList.Distinct().Count = 1, 1, 2)
            ElseIf number = sizeList.Count Then '约束一致
                ' With number set, "50-50" and number 2 gives 1. The same text with number 3 gives
                ' 3, because the piece count does not match.
                Return IIf(sizeList.Distinct().Count = 1, 1, 2)
            Else
                Return 3
            End If
        Else
            Return resultValue
        End If

    End Function

    ''' <summary>
    ''' 返回通过某个分隔符的数量
    ''' </summary>
    ''' <param name="sizeStr">大小尺寸</param>
    ''' <param name="delValue">值,一般x</param>
    Public Shared Function ContactSizeCountX(ByVal sizeStr As String, Optional ByVal delValue As String = "x") As Integer
        ' Counts the non-empty pieces after splitting on the given separator. Strings.Split
        ' compares case-sensitively by default, so "X" and "x" are different separators. Example:
        ' "300x300x200" gives 3 and "300x" gives 1.
        Dim sizeList As List(Of String) = Split(sizeStr, delValue).ToList()
        Dim sizeNewList = From item In sizeList Where item.Length > 0
        Return sizeNewList.Count
    End Function

    ''' <summary>
    ''' 获取接头的数量
    ''' </summary>
    ''' <param name="sizeStr">接头的尺寸字符串</param>
    Public Shared Function ContactSizeCount(ByVal sizeStr As String) As Integer
        ' Separators are tried in the order "-", "x", "×", "X", and the first one present decides.
        ' Mixed text such as "300x200-200x150" is therefore split on "-" and counts 2. Other
        ' examples: "50-50-32" gives 3 and "300x200" gives 2.
        If sizeStr.IndexOf("-") >= 0 Then
            Dim sizeList As List(Of String) = Split(sizeStr, "-").ToList()
            Dim sizeNewList = From item In sizeList Where item.Length > 0
            Return sizeNewList.Count
        ElseIf sizeStr.IndexOf("x") >= 0 Then
            Return ContactSizeCountX(sizeStr, "x")
        ElseIf sizeStr.IndexOf("×") >= 0 Then
            Return ContactSizeCountX(sizeStr, "×")
        ElseIf sizeStr.IndexOf("X") >= 0 Then
            Return ContactSizeCountX(sizeStr, "X")
        Else
            ' No separator was found, so splitting on "-" leaves the whole text as one piece. A
            ' non-empty size such as "100" counts 1 and an empty string counts 0.
            Dim sizeList As List(Of String) = Split(sizeStr, "-").ToList()
            Dim sizeNewList = From item In sizeList Where item.Length > 0
            Return sizeNewList.Count
        End If

    End Function

    ''' <summary>
    ''' 获取接头尺寸的长宽
    ''' </summary>
    ''' <param name="sizeStr">连接尺寸字符</param>
    ''' <param name="width">宽度</param>
    ''' <param name="height">长度</param>
    Public Shared Sub GetSizeWidthAndHeigh(ByVal sizeStr As String, ByRef width As String, ByRef height As String)
        Dim countNum As Integer = 0
        ' Only the part before the first "-" is used, and only a lowercase "x" separates width
        ' from height; "×" or "X" land in the else branch. Example: "300x200-150x100" passes "300"
        ' and "200" to CommonClass.ToExtractNumberStr for width and height. "150" passes "150" for
        ' width and leaves height "".
        Dim sizeList As List(Of String) = Split(sizeStr, "-").ToList()
        If sizeList.Count > 0 Then
            If sizeList(0).IndexOf("x"c) >= 0 Then
                Dim xList() As String = sizeList(0).Split("x"c)
                width = CommonClass.ToExtractNumberStr(xList(0))
                height = CommonClass.ToExtractNumberStr(xList(1))
            Else
                width = CommonClass.ToExtractNumberStr(sizeList(0))
                height = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取接头尺寸的长宽或者直径，返回是否是长宽(不需要加*)
    ''' </summary>
    ''' <param name="sizeStr">连接尺寸字符</param>
    ''' <param name="width">宽度或者直径</param>
    ''' <param name="height">高度</param>
    Public Shared Function GetSizeWidthAndHeighOrDiameter(ByVal sizeStr As String, ByRef width As String, ByRef height As String) As Boolean
        Dim result As Boolean = False
        ' Extends GetSizeWidthAndHeigh to four separators, tried in the order "x", "×", "X", "/"
        ' on the part before the first "-". It returns True for a two-value size. It returns False
        ' for a single value, which goes to width as a diameter with height "". Example: "50/100"
        ' returns True with "50" and "100" handed to the extractor.
        Dim sizeList As List(Of String) = Split(sizeStr, "-").ToList()
        If sizeList.Count > 0 Then
            If sizeList(0).IndexOf("x"c) >= 0 Then
                Dim xList() As String = sizeList(0).Split("x"c)
                width = CommonClass.ToExtractNumberStr(xList(0))
                ' A size with nothing after the separator, e.g. "300x", still fills height, from
                ' the empty second piece.
                height = CommonClass.ToExtractNumberStr(xList(1))
                result = True
            ElseIf sizeList(0).IndexOf("×"c) >= 0 Then
                Dim xList() As String = sizeList(0).Split("×"c)
                width = CommonClass.ToExtractNumberStr(xList(0))
                height = CommonClass.ToExtractNumberStr(xList(1))
                result = True
            ElseIf sizeList(0).IndexOf("X"c) >= 0 Then
                Dim xList() As String = sizeList(0).Split("X"c)
                width = CommonClass.ToExtractNumberStr(xList(0))
                height = CommonClass.ToExtractNumberStr(xList(1))
                result = True
            ElseIf sizeList(0).IndexOf("/"c) >= 0 Then
                Dim xList() As String = sizeList(0).Split("/"c)
                width = CommonClass.ToExtractNumberStr(xList(0))
                height = CommonClass.ToExtractNumberStr(xList(1))
                result = True
            Else
                width = CommonClass.ToExtractNumberStr(sizeList(0))
                height = ""
                result = False
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 获取字符串数字
    ''' </summary>
    ''' <param name="key">字符</param>
    Public Shared Function RemoveNotNumber(ByVal key As String) As Double

        ' Removes ASCII letters and spaces, then parses with the current culture. Any other
        ' character left in, such as a non-ASCII symbol, makes the parse fail and the result 0.
        ' Example: "150 mm" becomes "150" and yields 150; "Φ25" keeps the "Φ" and yields 0.
        Dim valueNumber As Double = 0
        Dim str As String = System.Text.RegularExpressions.Regex.Replace(key, "[a-zA-Z ]", "")
        Double.TryParse(str, valueNumber)
        Return valueNumber
    End Function

    ''' <summary>
    ''' Builds a straight line from the first to the second point in GetElementXYZ order: connector
    ''' Id order for family instances, start to end for curves. An element reporting any other
    ''' number of points, such as three, gives Nothing.
    ''' </summary>
    Public Shared Function GetLineModel(ByVal elem As Element) As Line
        Dim lin As Line = Nothing
        Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
        If xyzList.Count = 2 Then
            lin = Line.CreateBound(xyzList(0), xyzList(1))
        End If
        Return lin
    End Function
    ''' <summary>
    ''' 获取线模型 根据相同的点
    ''' </summary>
    ''' <param name="elem">元素</param>
    ''' <param name="pt">元素与其相交的点</param>
    ''' <param name="isIdentical">true 相同，false 不相同</param>
    Public Shared Function GetLineModelByIdenticalPT(ByVal elem As Element, ByVal pt As XYZ, Optional ByVal isIdentical As Boolean = True) As Line
        ' Returns the element's two-point line oriented so that it starts at the endpoint within
        ' 0.0001 ft of pt. If neither endpoint matches, or isIdentical is False, the result is
        ' Nothing.
        Dim lin As Line = Nothing
        Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
        If xyzList.Count = 2 Then
            If isIdentical Then
                If IsIdenticalXYZ(xyzList(0), pt) Then
                    lin = Line.CreateBound(xyzList(0), xyzList(1))
                ElseIf IsIdenticalXYZ(xyzList(1), pt) Then
                    lin = Line.CreateBound(xyzList(1), xyzList(0))
                End If
            End If
        End If
        Return lin
    End Function
    ''' <summary>
    ''' 获取线模型 根据相同的点
    ''' </summary>
    ''' <param name="elem">元素</param>
    ''' <param name="pt">元素与其相交的点</param>
    ''' <param name="differentPt">元素与其不相交的点</param>
    ''' <param name="isIdentical">true 相同，false 不相同</param>
    Public Shared Function GetLineModelByIdenticalPT(ByVal elem As Element, ByVal pt As XYZ, ByRef differentPt As XYZ, Optional ByVal isIdentical As Boolean = True) As Line
        ' Same orientation rule as the overload above, and it also hands back the far endpoint
        ' through differentPt. differentPt keeps its incoming value when no endpoint matches.
        Dim lin As Line = Nothing
        Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
        If xyzList.Count = 2 Then
            If isIdentical Then
                If IsIdenticalXYZ(xyzList(0), pt) Then
                    lin = Line.CreateBound(xyzList(0), xyzList(1))
                    differentPt = xyzList(1)
                ElseIf IsIdenticalXYZ(xyzList(1), pt) Then
                    lin = Line.CreateBound(xyzList(1), xyzList(0))
                    differentPt = xyzList(0)
                End If
            End If
        End If
        Return lin
    End Function

    ''' <summary>
    ''' Builds one ElemXYZ per connector, carrying the connector Id and origin, and sets Elem to the
    ''' element on the other side. The list stays in connector iteration order; IntersectionPt sorts
    ''' it by ID. Skip rules per element kind match those of ConnectorElements, except that no
    ''' connector type is skipped here. An element that is none of the five handled kinds returns an
    ''' empty list.
    ''' </summary>
    Public Shared Function GetElemPtSort(ByVal ele As Element) As List(Of ElemXYZ)
        Dim ptlist As List(Of ElemXYZ) = New List(Of ElemXYZ)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            ' A family instance without a connector manager yields the empty list.
            If mep.MEPModel.ConnectorManager Is Nothing Then Return ptlist
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim pipconn As Connector = TryCast(connectors.Current, Connector)
                ' Unconnected connectors are still added, so the list holds one entry per
                ' connector and Elem is left as constructed for those entries.
                Dim elemPt As ElemXYZ = New ElemXYZ(pipconn.Id, pipconn.Origin)
                If pipconn.IsConnected Then
                    Dim refConnectorSet As ConnectorSet = pipconn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            ' Refs owned by the same element are skipped, so an element is not
                            ' listed as its own neighbour. MEPSystem owners and non-movable
                            ' connectors are skipped as well.
                            If otherConnector.Owner.UniqueId = pipconn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            ElseIf Not otherConnector.IsMovable Then
                                Continue While
                            Else
                                ' If several refs qualify, the last one visited overwrites Elem.
                                elemPt.Elem = otherConnector.Owner
                            End If
                        End If
                    End While
                End If
                ptlist.Add(elemPt)
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim pipconn As Connector = TryCast(connectors.Current, Connector)
                    Dim elemPt As ElemXYZ = New ElemXYZ(pipconn.Id, pipconn.Origin)
                    If pipconn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = pipconn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then

                                If otherConnector.Owner.UniqueId = pipconn.Owner.UniqueId Then
                                    Continue While
                                ElseIf Not otherConnector.IsMovable Then
                                    Continue While
                                Else
                                    elemPt.Elem = otherConnector.Owner
                                End If
                            End If
                        End While
                    End If
                    ptlist.Add(elemPt)
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim pipconn As Connector = TryCast(connectors.Current, Connector)
                        Dim elemPt As ElemXYZ = New ElemXYZ(pipconn.Id, pipconn.Origin)
                        ' Duct connectors are followed only when they are themselves movable as
                        ' well as connected; the pipe branch has no such condition.
                        If pipconn.IsConnected AndAlso pipconn.IsMovable Then
                            Dim refConnectorSet As ConnectorSet = pipconn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                If Not otherConnector Is Nothing Then

                                    If otherConnector.Owner.UniqueId = pipconn.Owner.UniqueId Then
                                        Continue While
                                    ElseIf Not otherConnector.IsMovable Then
                                        Continue While
                                    Else
                                        elemPt.Elem = otherConnector.Owner
                                    End If
                                End If
                            End While
                        End If
                        ptlist.Add(elemPt)
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim pipconn As Connector = TryCast(connectors.Current, Connector)
                            Dim elemPt As ElemXYZ = New ElemXYZ(pipconn.Id, pipconn.Origin)
                            If pipconn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = pipconn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then

                                        ' The conduit and cable tray branches skip only self-owned
                                        ' refs, so MEPSystem owners and non-movable connectors are
                                        ' accepted there.
                                        If otherConnector.Owner.UniqueId = pipconn.Owner.UniqueId Then
                                            Continue While
                                        Else
                                            elemPt.Elem = otherConnector.Owner
                                        End If
                                    End If
                                End While
                            End If
                            ptlist.Add(elemPt)
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim pipconn As Connector = TryCast(connectors.Current, Connector)
                                Dim elemPt As ElemXYZ = New ElemXYZ(pipconn.Id, pipconn.Origin)
                                If pipconn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = pipconn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then

                                            If otherConnector.Owner.UniqueId = pipconn.Owner.UniqueId Then
                                                Continue While
                                            Else
                                                elemPt.Elem = otherConnector.Owner
                                            End If
                                        End If
                                    End While
                                End If
                                ptlist.Add(elemPt)
                            End While
                        End If
                    End If
                End If
            End If



        End If
        Return ptlist
    End Function


    ''' <summary>
    ''' 判断元素是否是线模型
    ''' </summary>
    ''' <param name="elem">元素</param>
    ''' <returns>true是</returns>
    Public Shared Function IsLocationCurve(ByVal elem As Element) As Boolean
        ' True for elements placed by a curve; TryCast yields Nothing for point-placed families
        ' and for elements with no curve location.
        Dim locCurve As LocationCurve = TryCast(elem.Location, LocationCurve)
        Return Not locCurve Is Nothing
    End Function
    ''' <summary>
    ''' 获取Element 连接点相交的点 ,可以根据角度完成后续修改
    ''' </summary>
    ''' <param name="list">元素集合序号与其连接的Element</param>
    ''' <returns>Element 连接点相交的点</returns>
    Public Shared Function IntersectionPt(ByVal list As List(Of ElemXYZ)) As XYZ

        ' Sorts by connector ID first so that list(0), list(1) and list(2) are stable. Both the
        ' arc fallback and WithThePlaneLine read these three entries, so the list needs at least
        ' three points.
        list = list.OrderBy(Function(x) x.ID).ToList
        Dim revxyz As XYZ = Nothing

        ' The fallback centre is the centre of the arc through the first three connector origins.
        ' Collinear points cannot form an arc, and Arc.Create rejects them.
        Dim arcCenter = Function() As XYZ
                            Dim centerArc As Arc = Arc.Create(list(0).ElemPoint, list(1).ElemPoint, list(2).ElemPoint)
                            Return centerArc.Center
                        End Function

        ' Line intersection is tried only when at least two connectors have a neighbour; otherwise
        ' the arc centre is used directly.
        Dim eleList = From item In list Where Not item.Elem Is Nothing
        If eleList.Count > 1 Then
            Dim linList = New List(Of Line)
            For Each para As ElemXYZ In list
                If para.Elem Is Nothing Then
                    Continue For
                End If
                ' A curve-placed neighbour contributes its own start-to-end line. A neighbour
                ' reporting exactly two points contributes one line from GeometryParallelLine for
                ' each curve-placed element joined to it, aligned with that element's centreline.
                If TypeOf para.Elem.Location Is LocationCurve Then
                    Dim elemcur As Curve = CType(para.Elem.Location, LocationCurve).Curve
                    linList.Add(Line.CreateBound(elemcur.GetEndPoint(0), elemcur.GetEndPoint(1)))
                Else
                    Dim ptList As List(Of XYZ) = GetElementXYZ(para.Elem)
                    If ptList.Count <> 2 Then
                        Continue For
                    End If
                    Dim eleParalist = ConnectorElements(para.Elem)
                    For Each ele As Element In eleParalist
                        If TypeOf ele.Location Is LocationCurve Then
                            Dim elemcur As Curve = CType(ele.Location, LocationCurve).Curve
                            linList.Add(GeometryParallelLine(para.Elem, DirectCast(elemcur, Line)))
                        End If
                    Next

                End If
            Next
            ' With two or more lines, they are projected onto the plane of the first three
            ' connector points and intersected. A Nothing result there still falls back to the arc
            ' centre.
            If linList.Count > 1 Then
                revxyz = WithThePlaneLine(list(0).ElemPoint, list(1).ElemPoint, list(2).ElemPoint, linList)
            End If

            If revxyz Is Nothing Then
                revxyz = arcCenter.Invoke()
            End If
        Else
            revxyz = arcCenter.Invoke()
        End If
        Return revxyz
    End Function
    ''' <summary>
    ''' 获取元素坐标，从小到大依次
    ''' </summary>
    ''' <param name="ele">元素</param>
    Public Shared Function GetElementXYZ(ByVal ele As Element) As List(Of XYZ)
        ' Family instances report connector origins keyed by connector Id, skipping connectors
        ' whose profile shape is Invalid. Pipe and duct accessories keep every remaining
        ' connector; other categories also drop connectors whose ConnectorType is 32. Curve-placed
        ' elements return the start and then the end of the location curve, and any other element
        ' returns an empty list.
        Dim ptList As List(Of XYZ) = New List(Of XYZ)
        Dim ptDic As Dictionary(Of Integer, XYZ) = New Dictionary(Of Integer, XYZ)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return ptList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext

                Dim conn As Connector = TryCast(connectors.Current, Connector)
                If conn.Shape = ConnectorProfileType.Invalid Then
                    Continue While
                ElseIf ele.Category.Id.IntegerValue = BuiltInCategory.OST_PipeAccessory And Not conn Is Nothing Then
                    ptDic.Add(conn.Id, conn.Origin)
                ElseIf ele.Category.Id.IntegerValue = BuiltInCategory.OST_DuctAccessory And Not conn Is Nothing Then
                    ptDic.Add(conn.Id, conn.Origin)
                ElseIf Not conn.ConnectorType = 32 Then
                    ptDic.Add(conn.Id, conn.Origin)
                End If


            End While
            ' Sorting by Id makes the order repeatable across calls: a tee with connector Ids 3,
            ' 1, 2 comes back as 1, 2, 3. Having three points also makes GetLineModel return
            ' Nothing for it.
            For Each item In ptDic.Keys.OrderBy(Function(x) x)
                ptList.Add(ptDic(item))
            Next
        Else
            Dim loca As LocationCurve = TryCast(ele.Location, LocationCurve)
            If Not loca Is Nothing Then
                ' A HermiteSpline location contributes only its two end points, so callers see it
                ' as a straight run between them. Any other curve goes through TryCast to Line.
                If TypeOf loca.Curve Is HermiteSpline Then
                    Dim spline As HermiteSpline = TryCast(loca.Curve, HermiteSpline)
                    ptList.Add(spline.GetEndPoint(0))
                    ptList.Add(spline.GetEndPoint(1))
                Else
                    Dim curveLine As Line = TryCast(loca.Curve, Line)
                    ptList.Add(curveLine.GetEndPoint(0))
                    ptList.Add(curveLine.GetEndPoint(1))
                End If
            End If

        End If
        Return ptList
    End Function

    ''' <summary>
    ''' 获取管件周围的元素 ,默认最大尺寸0.5m的扩展，复用性较弱
    ''' </summary>
    ''' <param name="ele">管件元素</param>
    ''' <param name="doc">项目文档</param>
    Public Shared Function GetPipeFittingElementList(ByVal ele As Element, ByVal doc As Document) As List(Of Element)

        ' Revit gives Nothing when the element has no box in the active view, and this is turned
        ' into an exception rather than an empty list.
        Dim rang = ele.BoundingBox(doc.ActiveView)
        If rang Is Nothing Then Throw New Exception("没有范围")

        ' A margin of 0.5 m in feet: 0.5 × 1000 / 304.8 ≈ 1.640 ft, added on every side of the
        ' box.
        Dim exp As Double = 0.5 * 1000 / 304.8
        Dim min = New XYZ(rang.Min.X - exp, rang.Min.Y - exp, rang.Min.Z - exp)
        Dim max = New XYZ(rang.Max.X + exp, rang.Max.Y + exp, rang.Max.Z + exp)
        Dim boxOutline As Outline = New Outline(min, max)

        Dim elementIdList = New List(Of ElementId)
        elementIdList.Add(ele.Id)

        Dim collector = New FilteredElementCollector(doc)
        ' The element itself is excluded so that it does not match its own enlarged box. The
        ' results are then limited to the OST_PipeCurves and OST_ElectricalFixtures categories.
        collector.Excluding(elementIdList)
        Dim bbFilter = New BoundingBoxIntersectsFilter(boxOutline)
        Dim bclist = New List(Of BuiltInCategory)
        bclist.Add(BuiltInCategory.OST_PipeCurves)
        bclist.Add(BuiltInCategory.OST_ElectricalFixtures)

        Dim blog = New ElementMulticategoryFilter(bclist)
        Dim exfList = collector.WherePasses(bbFilter).WherePasses(blog).ToElements()
        Return exfList

    End Function
    ''' <summary>
    ''' 获取元素范围，考虑翻模误差，根据自身范围扩大，分为 为预制件的凹出产生的不规则图形或圆形或圆角
    '''                          分为 管道图形与预制件图形不保持在同一图上，由于接口处实际上管道图形与预制件图形已存在一定偏差，但是储存范围队尾的情况均为垂直管子的
    ''' 所以将预制件四面扩展亮边管道图形之间的间隙
    ''' </summary>
    ''' <param name="ele">元素</param>
    ''' <param name="doc">文档</param>
    ''' <param name="builtList">类别限制，默认为Nothing</param>
    Public Shared Function GetElementListByBoundingBoxXYZ(ByVal ele As Element, ByVal doc As Document,
                                                          Optional ByVal builtList As List(Of BuiltInCategory) = Nothing) As List(Of Element)
        ' Uses the same enlarged box as GetPipeFittingElementList: 0.5 m ≈ 1.640 ft per side, the
        ' element excluded, and an exception when the active view gives no box. Here the category
        ' filter is optional, and the result keeps only elements whose location tests as a curve
        ' or a point.
        Dim revlist As List(Of Element) = New List(Of Element)
        Dim rang = ele.BoundingBox(doc.ActiveView)
        If rang Is Nothing Then Throw New Exception("没有范围")
        Dim exp As Double = 0.5 * 1000 / 304.8
        Dim min = New XYZ(rang.Min.X - exp, rang.Min.Y - exp, rang.Min.Z - exp)
        Dim max = New XYZ(rang.Max.X + exp, rang.Max.Y + exp, rang.Max.Z + exp)
        Dim boxOutline As Outline = New Outline(min, max)
        Dim elementIdList = New List(Of ElementId)
        elementIdList.Add(ele.Id)
        Dim collector = New FilteredElementCollector(doc)
        collector.Excluding(elementIdList)
        Dim bbFilter = New BoundingBoxIntersectsFilter(boxOutline)
        If builtList Is Nothing Then
            ' With no category list, every element intersecting the box is examined, so the
            ' location test is the only filter.
            revlist = collector.WherePasses(bbFilter).ToElements.Where(Function(x)
                                                                           Return x.IsLocationCurve OrElse
                                                                   x.IsLocationPoint
                                                                       End Function).ToList
        Else

            Dim blog = New ElementMulticategoryFilter(builtList)
            Dim transList = collector.WherePasses(bbFilter).WherePasses(blog).ToElements()
            revlist = transList.Where(Function(x)
                                          Return x.IsLocationCurve OrElse
                                              x.IsLocationPoint
                                      End Function).ToList
        End If
        Return revlist

    End Function

    ''' <summary>
    ''' 获取元素范围，考虑翻模误差，根据自身范围扩大，分为 预制件或者接口最大范围(圆形的圆心出直径的点)
    ''' 不管怎么翻管道 预制件或者接口肯定是包围或者接近的
    ''' </summary>
    ''' <param name="ele">元素</param>
    ''' <param name="doc">文档</param>
    ''' <param name="builtList">类别限制，默认为Nothing</param>
    Public Shared Function GetElementListByBoundingBoxPointXYZ(ByVal ele As Element, ByVal doc As Document, ByVal pt As XYZ,
                                                          Optional ByVal builtList As List(Of BuiltInCategory) = Nothing) As List(Of Element)
        Dim revlist As List(Of Element) = New List(Of Element)

        ' Keeps elements whose bounding box contains pt. Unlike the box-intersect variants there
        ' is no margin and the element is not excluded, so it appears in the result when its own
        ' box holds pt.
        Dim bbFilter = New BoundingBoxContainsPointFilter(pt)
        Dim fec = New FilteredElementCollector(doc)

        If builtList Is Nothing Then

            revlist = fec.WherePasses(bbFilter).ToElements
        Else
            Dim bclist As ElementMulticategoryFilter = New ElementMulticategoryFilter(builtList)
            revlist = fec.WherePasses(bbFilter).WherePasses(bclist).ToElements

        End If


        Return revlist

    End Function


    ''' <summary>
    ''' Returns the PartType of a family instance whose MEPModel is a MechanicalFitting, and
    ''' Undefined for anything else, including plain pipes and family instances with another
    ''' MEPModel kind. IsExtensionType and IsComponentType switch to size counting when they get
    ''' Undefined.
    ''' </summary>
    Public Shared Function GetMEPModelPartType(ByVal ele As Element) As Autodesk.Revit.DB.PartType
        Dim type As Autodesk.Revit.DB.PartType = Autodesk.Revit.DB.PartType.Undefined
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            Dim fitting As Autodesk.Revit.DB.Mechanical.MechanicalFitting = TryCast(mep.MEPModel, Autodesk.Revit.DB.Mechanical.MechanicalFitting)
            If Not fitting Is Nothing Then
                type = fitting.PartType
            End If
        End If

        Return type

    End Function

    ''' <summary>
    ''' 获取连接元素
    ''' </summary>
    ''' <param name="ele">对象</param>
    Public Shared Function ConnectorAllElements(ByVal ele As Element, Optional ByVal whereCategoryList As List(Of Integer) = Nothing) As List(Of Element)
        ' Collects the owners of the connectors attached to ele's connectors, optionally limited
        ' to the category ids in whereCategoryList. Unlike ConnectorElements, the family instance
        ' and pipe branches apply no movable test, and the pipe branch does not exclude MEPSystem
        ' owners. A neighbour joined at two connectors appears twice, because duplicates are not
        ' removed.
        Dim elemList As List(Of Element) = New List(Of Element)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return elemList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim conn As Connector = TryCast(connectors.Current, Connector)
                If conn.IsConnected Then
                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            Else
                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                    elemList.Add(otherConnector.Owner)
                                Else
                                    ' The list holds integer category ids, e.g. the value of
                                    ' BuiltInCategory.OST_PipeCurves. An owner is added when any
                                    ' entry equals its category id.
                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                        elemList.Add(otherConnector.Owner)
                                    End If
                                End If
                            End If
                        End If
                    End While

                End If
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim conn As Connector = TryCast(connectors.Current, Connector)
                    If conn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = conn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then
                                If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End If
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim conn As Connector = TryCast(connectors.Current, Connector)
                        ' Duct connectors are followed only when they are connected and movable
                        ' themselves; the conduit and cable tray branches below apply only the
                        ' self-owner test.
                        If conn.IsConnected AndAlso conn.IsMovable Then
                            Dim refConnectorSet As ConnectorSet = conn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)

                                If Not otherConnector Is Nothing Then
                                    If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                        Continue While
                                    Else
                                        If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                            elemList.Add(otherConnector.Owner)
                                        Else
                                            If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                elemList.Add(otherConnector.Owner)
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim conn As Connector = TryCast(connectors.Current, Connector)
                            If conn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then
                                        If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                            Continue While
                                        Else
                                            If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                elemList.Add(otherConnector.Owner)
                                            Else
                                                If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                    elemList.Add(otherConnector.Owner)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                            End If
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim conn As Connector = TryCast(connectors.Current, Connector)
                                If conn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then
                                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                                Continue While
                                            Else
                                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                    elemList.Add(otherConnector.Owner)
                                                Else
                                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                        elemList.Add(otherConnector.Owner)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    End If
                End If
            End If



        End If
        Return elemList
    End Function

    ''' <summary>
    ''' 获取连接元素,一般用于aux
    ''' </summary>
    ''' <param name="ele">对象</param>
    Public Shared Function ConnectorElements(ByVal ele As Element, Optional ByVal whereCategoryList As List(Of Integer) = Nothing) As List(Of Element)
        ' Returns owners of attached connectors. The family instance branch skips self, MEPSystem
        ' owners and non-movable connectors, and wraps IsConnected in a Try. PipeDrainPlug and
        ' IntersectionPt call this method. As in ConnectorAllElements, a neighbour reached through
        ' two connectors is listed twice.
        Dim elemList As List(Of Element) = New List(Of Element)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return elemList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim conn As Connector = TryCast(connectors.Current, Connector)
                ' Connectors whose ConnectorType is 32 are skipped and the scan goes on.
                If conn.ConnectorType = 32 Then
                    Continue While
                End If
                Dim result As Boolean = False
                ' A failure reading IsConnected is treated as unconnected rather than ending the
                ' whole walk.
                Try
                    result = conn.IsConnected
                Catch ex As Exception
                    result = False
                End Try

                If result Then


                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            ElseIf Not otherConnector.IsMovable Then
                                Continue While
                            Else
                                ' A Nothing or empty whereCategoryList means no category filter;
                                ' otherwise the owner's integer category id must appear in it.
                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                    elemList.Add(otherConnector.Owner)
                                Else
                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                        elemList.Add(otherConnector.Owner)
                                    End If
                                End If
                            End If
                        End If
                    End While

                End If
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim conn As Connector = TryCast(connectors.Current, Connector)
                    If conn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = conn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then

                                If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                    Continue While
                                ElseIf Not otherConnector.IsMovable Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End If
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim conn As Connector = TryCast(connectors.Current, Connector)
                        If conn.IsConnected AndAlso conn.IsMovable Then
                            Dim refConnectorSet As ConnectorSet = conn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)

                                If Not otherConnector Is Nothing Then
                                    If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                        Continue While
                                    ElseIf Not otherConnector.IsMovable Then
                                        Continue While
                                    Else
                                        If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                            elemList.Add(otherConnector.Owner)
                                        Else
                                            If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                elemList.Add(otherConnector.Owner)
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim conn As Connector = TryCast(connectors.Current, Connector)
                            ' Conduits and cable trays keep any owner other than the element
                            ' itself.
                            If conn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then

                                        If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                            Continue While
                                        Else
                                            If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                elemList.Add(otherConnector.Owner)
                                            Else
                                                If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                    elemList.Add(otherConnector.Owner)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                            End If
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim conn As Connector = TryCast(connectors.Current, Connector)
                                If conn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then
                                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                                Continue While
                                            Else
                                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                    elemList.Add(otherConnector.Owner)
                                                Else
                                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                        elemList.Add(otherConnector.Owner)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    End If
                End If
            End If



        End If
        Return elemList
    End Function
    ''' <summary>
    ''' 获取连接管道线相反的元素
    ''' </summary>
    ''' <param name="ele">管件或者管道线抑或桥架线</param>
    ''' <param name="isMovable">true 管件，false 管道线抑或桥架线</param>
    Public Shared Function ConnectorIsMovableElements(ByVal ele As Element, ByVal isMovable As Boolean, Optional ByVal whereCategoryList As List(Of Integer) = Nothing) As List(Of Element)
        ' Keeps neighbours whose connector IsMovable equals the isMovable argument; the test
        ' IsMovable = Not isMovable skips the others. Every branch applies this filter, conduit
        ' and cable tray included. Only the family instance branch also skips MEPSystem owners,
        ' and the duct branch additionally requires ele's own connector to be movable.
        Dim elemList As List(Of Element) = New List(Of Element)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return elemList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim conn As Connector = TryCast(connectors.Current, Connector)
                If conn.IsConnected Then
                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            Else
                                ' Example: with isMovable True, a neighbour connector reporting
                                ' IsMovable True is kept and one reporting False is skipped;
                                ' passing False inverts this.
                                If otherConnector.IsMovable = Not isMovable Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End While

                End If
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim conn As Connector = TryCast(connectors.Current, Connector)
                    If conn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = conn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then

                                If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                    Continue While
                                ElseIf otherConnector.IsMovable = Not isMovable Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End If
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim conn As Connector = TryCast(connectors.Current, Connector)
                        ' The duct's own connector must still be movable here, so with isMovable
                        ' False a duct reaches non-movable neighbours only through its movable
                        ' connectors.
                        If conn.IsConnected AndAlso conn.IsMovable Then
                            Dim refConnectorSet As ConnectorSet = conn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)

                                If Not otherConnector Is Nothing Then
                                    If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                        Continue While
                                    ElseIf otherConnector.IsMovable = Not isMovable Then
                                        Continue While
                                    Else
                                        If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                            elemList.Add(otherConnector.Owner)
                                        Else
                                            If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                elemList.Add(otherConnector.Owner)
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim conn As Connector = TryCast(connectors.Current, Connector)
                            If conn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then

                                        If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                            Continue While
                                        ElseIf otherConnector.IsMovable = Not isMovable Then
                                            Continue While
                                        Else
                                            If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                elemList.Add(otherConnector.Owner)
                                            Else
                                                If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                    elemList.Add(otherConnector.Owner)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                            End If
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim conn As Connector = TryCast(connectors.Current, Connector)
                                If conn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then
                                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                                Continue While
                                            ElseIf otherConnector.IsMovable = Not isMovable Then
                                                Continue While
                                            Else
                                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                    elemList.Add(otherConnector.Owner)
                                                Else
                                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                        elemList.Add(otherConnector.Owner)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    End If
                End If
            End If

        End If
        Return elemList
    End Function

    ''' <summary>
    ''' 获取连接管道线相反的类型
    ''' </summary>
    ''' <param name="ele">管件或者管道线抑或桥架线</param>
    ''' <param name="whereCategoryList">类型，只能是管道类型，其他类型不适用</param>
    Public Shared Function ConnectorWhereCategoryList(ByVal ele As Element, Optional ByVal whereCategoryList As List(Of BuiltInCategory) = Nothing) As List(Of Element)
        ' Follows the skip rules of ConnectorElements without its connector-type skip and without
        ' the Try around IsConnected. The category list holds BuiltInCategory values, compared
        ' with the owner's integer category id. Family instances skip self, MEPSystem owners and
        ' non-movable refs. Pipes and ducts skip self and non-movable refs, and conduits and cable
        ' trays skip only self.
        Dim elemList As List(Of Element) = New List(Of Element)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return elemList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim conn As Connector = TryCast(connectors.Current, Connector)
                If conn.IsConnected Then
                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            Else
                                If otherConnector.IsMovable = False Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        ' BuiltInCategory converts to its integer value for this
                                        ' comparison, so an entry such as OST_PipeCurves matches
                                        ' owners in that category.
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End While

                End If
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim conn As Connector = TryCast(connectors.Current, Connector)
                    If conn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = conn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then

                                If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                    Continue While
                                ElseIf otherConnector.IsMovable = False Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector.Owner)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector.Owner)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End If
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim conn As Connector = TryCast(connectors.Current, Connector)
                        If conn.IsConnected AndAlso conn.IsMovable Then
                            Dim refConnectorSet As ConnectorSet = conn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)

                                If Not otherConnector Is Nothing Then
                                    If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                        Continue While
                                    ElseIf otherConnector.IsMovable = False Then
                                        Continue While
                                    Else
                                        If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                            elemList.Add(otherConnector.Owner)
                                        Else
                                            If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                elemList.Add(otherConnector.Owner)
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim conn As Connector = TryCast(connectors.Current, Connector)
                            If conn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then

                                        If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                            Continue While
                                        Else
                                            If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                elemList.Add(otherConnector.Owner)
                                            Else
                                                If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                    elemList.Add(otherConnector.Owner)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                            End If
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim conn As Connector = TryCast(connectors.Current, Connector)
                                If conn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then
                                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                                Continue While
                                            Else
                                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                    elemList.Add(otherConnector.Owner)
                                                Else
                                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                        elemList.Add(otherConnector.Owner)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    End If
                End If
            End If

        End If
        Return elemList
    End Function

    ''' <summary>
    ''' 目前只适用于线模型，获取当前线模型管件可以连接或者管线可以连接的point
    ''' </summary>
    ''' <param name="ele">元素 连接件和线模型</param>
    ''' <param name="whereCategoryList">类型，只能是管道类型，其他类型不适用</param>
    Public Shared Function ConnectorWhereList(ByVal ele As Element, Optional ByVal whereCategoryList As List(Of Integer) = Nothing) As List(Of Connector)
        ' Returns the neighbouring Connector objects themselves rather than their owners, ordered
        ' by owner element id, highest first. Filtering follows ConnectorWhereCategoryList, except
        ' that a duct's own connector only has to be connected here, not movable. Example:
        ' connectors owned by elements 205 and 310 come back as 310, then 205.
        Dim elemList As List(Of Connector) = New List(Of Connector)
        Dim mep As Autodesk.Revit.DB.FamilyInstance = TryCast(ele, Autodesk.Revit.DB.FamilyInstance)
        If Not mep Is Nothing Then
            If mep.MEPModel.ConnectorManager Is Nothing Then Return elemList
            Dim connectors As ConnectorSetIterator = mep.MEPModel.ConnectorManager.Connectors.ForwardIterator()
            While connectors.MoveNext
                Dim conn As Connector = TryCast(connectors.Current, Connector)
                If conn.IsConnected Then
                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                    While refIterator.MoveNext
                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                        If Not otherConnector Is Nothing Then
                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                Continue While
                            ElseIf TypeOf otherConnector.Owner Is MEPSystem Then
                                Continue While
                            Else
                                If otherConnector.IsMovable = False Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End While

                End If
            End While
        Else

            Dim pip As Pipe = TryCast(ele, Pipe)
            If Not pip Is Nothing Then
                Dim connectors As ConnectorSetIterator = pip.ConnectorManager.Connectors.ForwardIterator()
                While connectors.MoveNext
                    Dim conn As Connector = TryCast(connectors.Current, Connector)
                    If conn.IsConnected Then
                        Dim refConnectorSet As ConnectorSet = conn.AllRefs
                        Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                        While refIterator.MoveNext
                            Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                            If Not otherConnector Is Nothing Then

                                If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                    Continue While
                                ElseIf otherConnector.IsMovable = False Then
                                    Continue While
                                Else
                                    If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                        elemList.Add(otherConnector)
                                    Else
                                        If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                            elemList.Add(otherConnector)
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End If
                End While
            Else
                Dim ductElem As Duct = TryCast(ele, Duct)

                If Not ductElem Is Nothing Then
                    Dim connectors As ConnectorSetIterator = ductElem.ConnectorManager.Connectors.ForwardIterator()
                    While connectors.MoveNext
                        Dim conn As Connector = TryCast(connectors.Current, Connector)
                        If conn.IsConnected Then
                            Dim refConnectorSet As ConnectorSet = conn.AllRefs
                            Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                            While refIterator.MoveNext
                                Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)

                                If Not otherConnector Is Nothing Then
                                    If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                        Continue While
                                    ElseIf otherConnector.IsMovable = False Then
                                        Continue While
                                    Else
                                        If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                            elemList.Add(otherConnector)
                                        Else
                                            If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                elemList.Add(otherConnector)
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End While
                Else
                    Dim conduitElem As Conduit = TryCast(ele, Conduit)

                    If Not conduitElem Is Nothing Then
                        Dim connectors As ConnectorSetIterator = conduitElem.ConnectorManager.Connectors.ForwardIterator()
                        While connectors.MoveNext
                            Dim conn As Connector = TryCast(connectors.Current, Connector)
                            If conn.IsConnected Then
                                Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                While refIterator.MoveNext
                                    Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                    If Not otherConnector Is Nothing Then

                                        If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                            Continue While
                                        Else
                                            If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                elemList.Add(otherConnector)
                                            Else
                                                If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                    elemList.Add(otherConnector)
                                                End If
                                            End If
                                        End If
                                    End If
                                End While
                            End If
                        End While
                    Else
                        Dim trayElem As CableTray = TryCast(ele, CableTray)
                        If Not trayElem Is Nothing Then
                            Dim connectors As ConnectorSetIterator = trayElem.ConnectorManager.Connectors.ForwardIterator()
                            While connectors.MoveNext
                                Dim conn As Connector = TryCast(connectors.Current, Connector)
                                If conn.IsConnected Then
                                    Dim refConnectorSet As ConnectorSet = conn.AllRefs
                                    Dim refIterator As ConnectorSetIterator = refConnectorSet.ForwardIterator()
                                    While refIterator.MoveNext
                                        Dim otherConnector As Connector = TryCast(refIterator.Current, Connector)
                                        If Not otherConnector Is Nothing Then
                                            If otherConnector.Owner.UniqueId = conn.Owner.UniqueId Then
                                                Continue While
                                            Else
                                                If whereCategoryList Is Nothing OrElse whereCategoryList.Count = 0 Then
                                                    elemList.Add(otherConnector)
                                                Else
                                                    If whereCategoryList.Any(Function(x) x = otherConnector.Owner.Category.Id.IntegerValue) Then
                                                        elemList.Add(otherConnector)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End While
                                End If
                            End While
                        End If
                    End If
                End If
            End If

        End If
        ' OrderByDescending is a stable sort, so connectors of the same owner keep the order in
        ' which the walk found them.
        Return elemList.OrderByDescending(Function(x) x.Owner.Id.IntegerValue).ToList
    End Function

    ''' <summary>
    ''' 余弦定理
    ''' </summary>
    ''' <param name="angle">弧度</param>
    ''' <param name="r">半径</param>
    Public Shared Function CosArcLength(ByVal angle As Double, ByVal r As Double) As Double
        ' Takes an angle in radians and a radius. The angle is folded, then the radius is divided
        ' by the cosine of the folded angle. The result is multiplied by HaoMi, so a radius in
        ' feet comes out in millimetres, and the absolute value is returned.
        Dim length As Double = r / Math.Cos(angle)
        Dim newAngle As Double = angle
        ' Folding rules: within 0.001 of π/2 the angle becomes π − angle, which is still about
        ' π/2. At or above 3π/4 it becomes π − angle. Between π/2 and 3π/4, or between π/4 and
        ' π/2, it becomes its distance from π/2. At π/4 or below it is unchanged. Examples: 150°,
        ' 120° and 60° all fold to 30°.
        If Math.Abs(newAngle - 1 / 2 * Math.PI) < 0.001 Then
            newAngle = Math.PI - newAngle
        ElseIf Math.Abs(newAngle) >= 3 / 4 * Math.PI Then
            newAngle = Math.PI - newAngle
        ElseIf Math.Abs(newAngle) > 1 / 2 * Math.PI And Math.Abs(newAngle) < 3 / 4 * Math.PI Then
            newAngle = Math.Abs(newAngle - 1 / 2 * Math.PI)
        ElseIf Math.Abs(newAngle) < 1 / 2 * Math.PI And Math.Abs(newAngle) > 1 / 4 * Math.PI Then
            newAngle = Math.Abs(newAngle - 1 / 2 * Math.PI)
        End If
        ' A right angle within 0.001 rad gives twice the radius; 0 or π gives the radius
        ' itself.
        If Math.Abs(newAngle - 1 / 2 * Math.PI) < 0.001 Then
            length = r * 2
        ElseIf Math.Abs(newAngle - 0) < 0.0001 Or Math.Abs(newAngle - Math.PI) < 0.0001 Then
            length = r
        Else
            ' Worked value: r = 0.5 at 60° folds to 30°, giving 0.5 / cos 30° ≈ 0.5774, and 0.5774
            ' × 304.8 ≈ 175.98. At exactly π/4 the angle is not strictly above π/4, so it stays
            ' 45° and gives about 1.414 × r.
            length = r / Math.Cos(newAngle)

        End If
        Return Math.Abs(length * HaoMi)
    End Function


    ''' <summary>
    ''' 平角U弯长度计算
    ''' </summary>
    ''' <param name="wgl">windows弯管线</param>
    ''' <param name="zgl">中弯管线</param>
    Public Shared Function PJYCLength(ByVal wgl As Line, ByVal zgl As Line) As Double
        ' Length for a U-bend made of two lines that share an endpoint within 0.001 ft per axis.
        ' zpt is the shared corner, wpt the other end of wgl and ypt the other end of zgl. The
        ' four endpoint pairings are tried in turn, and lines with no shared endpoint return 0.
        Dim revData As Double = 0
        Dim zpt As XYZ
        Dim wpt As XYZ
        Dim ypt As XYZ
        If IsIdenticalXYZPost(wgl.GetEndPoint(0), zgl.GetEndPoint(0)) Then
            zpt = wgl.GetEndPoint(0)
            wpt = wgl.GetEndPoint(1)
            ypt = zgl.GetEndPoint(1)
        ElseIf IsIdenticalXYZPost(wgl.GetEndPoint(0), zgl.GetEndPoint(1)) Then
            zpt = wgl.GetEndPoint(0)
            wpt = wgl.GetEndPoint(1)
            ypt = zgl.GetEndPoint(0)
        ElseIf IsIdenticalXYZPost(wgl.GetEndPoint(1), zgl.GetEndPoint(0)) Then
            zpt = wgl.GetEndPoint(1)
            wpt = wgl.GetEndPoint(0)
            ypt = zgl.GetEndPoint(1)
        ElseIf IsIdenticalXYZPost(wgl.GetEndPoint(1), zgl.GetEndPoint(1)) Then
            zpt = wgl.GetEndPoint(1)
            wpt = wgl.GetEndPoint(0)
            ypt = zgl.GetEndPoint(0)
        Else
            Return revData
        End If
        ' Both vectors run from the far ends toward the corner, so AngleTo gives the angle between
        ' the two lines at the corner, from 0 to π.
        Dim wvt As XYZ = zpt - wpt
        Dim yvt As XYZ = zpt - ypt
        Dim angle As Double = 0
        Dim tval As Double = wvt.AngleTo(yvt)
        angle = tval
        ' Applies the same fold as CosArcLength, with a tighter 0.00001 tolerance for the π/2
        ' test.
        If Math.Abs(angle - 1 / 2 * Math.PI) < 0.00001 Then
            angle = Math.PI - angle
        ElseIf Math.Abs(angle) >= 3 / 4 * Math.PI Then
            angle = Math.PI - angle
        ElseIf Math.Abs(angle) > 1 / 2 * Math.PI And Math.Abs(angle) < 3 / 4 * Math.PI Then
            angle = Math.Abs(angle - 1 / 2 * Math.PI)
        ElseIf Math.Abs(angle) < 1 / 2 * Math.PI And Math.Abs(angle) > 1 / 4 * Math.PI Then
            angle = Math.Abs(angle - 1 / 2 * Math.PI)
        End If


        ' A right angle uses the full length of wgl, 0 or π uses half of it, and other angles use
        ' half divided by the cosine of the folded angle. Example: wgl of 2 ft at 60° folds to
        ' 30°, giving 1 / cos 30° ≈ 1.1547 ft ≈ 351.95 mm. At 90° the result is 2 × 304.8 = 609.6
        ' mm.
        If Math.Abs(angle - 1 / 2 * Math.PI) < 0.00001 Then
            revData = wgl.Length
        ElseIf Math.Abs(angle - 0) < 0.00001 Or Math.Abs(angle - Math.PI) < 0.00001 Then
            revData = wgl.Length / 2
        Else
            revData = wgl.Length / 2 / Math.Cos(angle)

        End If
        Return Math.Abs(revData * HaoMi)
    End Function

    ''' <summary>
    ''' 判断是否相同的connector的位置-线模型的元素的时候，判断同一条线是否有相同的点
    ''' </summary>
    ''' <param name="x1">坐标1</param>
    ''' <param name="x2">坐标2</param>
    ''' <returns>false不相同 true相同</returns>
    Public Shared Function IsIdenticalXYZPost(ByVal x1 As XYZ, ByVal x2 As XYZ) As Boolean
        ' Per-axis box test with 0.001 ft on each coordinate, looser than the 0.0001 ft distance
        ' of IsIdenticalXYZ. Points 0.0009 ft apart on all three axes, about 0.00156 ft in
        ' distance, match here but not there.
        If Math.Abs(x1.X - x2.X) < 0.001 And Math.Abs(x1.Y - x2.Y) < 0.001 And Math.Abs(x1.Z - x2.Z) < 0.001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 是否同一个点
    ''' </summary>
    ''' <param name="x1">点1</param>
    ''' <param name="x2">点2</param>
    ''' <param name="distance">默认0.0001</param>
    Public Shared Function IsIdenticalXYZ(ByVal x1 As XYZ, ByVal x2 As XYZ, Optional ByVal distance As Double = 0.0001) As Boolean
        ' Euclidean distance strictly below the tolerance, 0.0001 ft by default. IsSameXYZ below
        ' performs the identical test.
        Return x1.DistanceTo(x2) < distance
    End Function
    ''' <summary>
    ''' 是否同一个点
    ''' </summary>
    ''' <param name="pt1">点1</param>
    ''' <param name="pt2">点2</param>
    ''' <param name="distance">默认0.0001</param>
    Public Shared Function IsSameXYZ(ByVal pt1 As XYZ, ByVal pt2 As XYZ, Optional ByVal distance As Double = 0.0001) As Boolean
        Return pt1.DistanceTo(pt2) < distance
    End Function

    ''' <summary>
    ''' 判断是否是同一平面的xoy xoz yoz
    ''' </summary>
    ''' <param name="x1">坐标1</param>
    ''' <param name="x2">坐标2</param>
    ''' <returns>false不是 true 是</returns>
    Public Shared Function IsIdenticalTwoAxisXYZ(ByVal x1 As XYZ, ByVal x2 As XYZ) As Boolean
        ' True when at least two coordinates agree within 0.00001 ft, meaning the segment between
        ' the points is parallel to a coordinate axis or the points coincide. Example: (0,0,0) and
        ' (0,0,5) share X and Y, so true; (0,0,0) and (1,1,0) share only Z, so false.
        Dim isvalue As Boolean = False
        If Math.Abs(x1.X - x2.X) < 0.00001 And Math.Abs(x1.Y - x2.Y) < 0.00001 Then
            isvalue = True
        ElseIf Math.Abs(x1.X - x2.X) < 0.00001 And Math.Abs(x1.Z - x2.Z) < 0.00001 Then
            isvalue = True
        ElseIf Math.Abs(x1.Y - x2.Y) < 0.00001 And Math.Abs(x1.Z - x2.Z) < 0.00001 Then
            isvalue = True
        End If
        Return isvalue
    End Function
    ''' <summary>
    ''' 根据固定元素坐标点与另外一个元素信息获取另外一个元素坐标点 不考虑平行线之间的配合是横向的延伸还是纵向的延伸
    ''' </summary>
    ''' <param name="fixedElement">元素</param>
    ''' <param name="ExtensionElement">需要延伸的元素</param>
    Public Shared Function XYZFocalPointExtensionCord(ByVal fixedElement As Element, ByVal ExtensionElement As Element) As XYZ
        ' Turns both elements into their two-point lines with GetLineModel and delegates to the
        ' Line overload. An element that does not report exactly two points gives a Nothing line.
        Dim revLine1 As Line = GetLineModel(fixedElement)
        Dim revLine2 As Line = GetLineModel(ExtensionElement)
        Return XYZFocalPointExtensionCord(revLine1, revLine2)
    End Function
    Public Shared Function XYZFocalPointExtensionCord(ByVal fixedLine As Line, ByVal ExtensionCord As Line) As XYZ
        Dim myXYZ As XYZ = Nothing
        Dim interr As IntersectionResultArray = New IntersectionResultArray()
        ' Only the Z coordinates pass through CommonClass.ToReserveDecimals before the lines are
        ' rebuilt, so X and Y keep full precision. The fixed line stays bounded and only the
        ' extension line is made unbound. A hit must therefore lie on the fixed segment but may be
        ' anywhere along the extended line.
        Dim lineaa As Line = Line.CreateBound(New XYZ(fixedLine.GetEndPoint(0).X, fixedLine.GetEndPoint(0).Y,
                                      CommonClass.ToReserveDecimals(fixedLine.GetEndPoint(0).Z)),
                                      New XYZ(fixedLine.GetEndPoint(1).X, fixedLine.GetEndPoint(1).Y,
                                      CommonClass.ToReserveDecimals(fixedLine.GetEndPoint(1).Z)))
        Dim lineab As Line = Line.CreateBound(New XYZ(ExtensionCord.GetEndPoint(0).X, ExtensionCord.GetEndPoint(0).Y,
                                     CommonClass.ToReserveDecimals(ExtensionCord.GetEndPoint(0).Z)),
                                     New XYZ(ExtensionCord.GetEndPoint(1).X, ExtensionCord.GetEndPoint(1).Y,
                                     CommonClass.ToReserveDecimals(ExtensionCord.GetEndPoint(1).Z)))

        Dim curveone As Curve = lineaa
        Dim curvetwo As Curve = lineab
        curvetwo.MakeUnbound()

        Dim set1 As SetComparisonResult = curveone.Intersect(curvetwo, interr)
        ' Revit reports a single-point crossing as Overlap. Parallel lines, or lines that do not
        ' meet, give another result, and the method then returns Nothing.
        If set1 = SetComparisonResult.Overlap AndAlso Not interr Is Nothing AndAlso interr.Size > 0 Then
            myXYZ = interr.Item(0).XYZPoint
        End If
        Return myXYZ
    End Function

    ''' <summary>
    ''' Plan-view variant: both lines are flattened to Z = 0 and intersected, with the fixed line
    ''' bounded and the other unbound, and the hit is lifted back to the Z of the fixed line's
    ''' start. Example: a fixed line at Z = 3 whose plan crosses the extended line at (2, 1) returns
    ''' (2, 1, 3). A vertical input flattens to a single point, which Line.CreateBound does not
    ''' accept.
    ''' </summary>
    Public Shared Function XYZFocalPointExtensionCordZ0(ByVal fixedLine As Line, ByVal ExtensionCord As Line) As XYZ
        Dim myXYZ As XYZ = Nothing
        Dim interr As IntersectionResultArray = New IntersectionResultArray()
        Dim v As Double = fixedLine.GetEndPoint(0).Z
        Dim lineaa As Line = Line.CreateBound(New XYZ(fixedLine.GetEndPoint(0).X, fixedLine.GetEndPoint(0).Y, 0),
                                      New XYZ(fixedLine.GetEndPoint(1).X, fixedLine.GetEndPoint(1).Y, 0))
        Dim lineab As Line = Line.CreateBound(New XYZ(ExtensionCord.GetEndPoint(0).X, ExtensionCord.GetEndPoint(0).Y, 0),
                                     New XYZ(ExtensionCord.GetEndPoint(1).X, ExtensionCord.GetEndPoint(1).Y, 0))

        Dim curveone As Curve = lineaa
        Dim curvetwo As Curve = lineab
        curvetwo.MakeUnbound()

        Dim set1 As SetComparisonResult = curveone.Intersect(curvetwo, interr)
        If set1 = SetComparisonResult.Overlap AndAlso Not interr Is Nothing AndAlso interr.Size > 0 Then
            myXYZ = New XYZ(interr.Item(0).XYZPoint.X, interr.Item(0).XYZPoint.Y, v)
        End If
        Return myXYZ
    End Function
    ''' <summary>
    ''' 根据固定的两个点，返回需要延伸的焦点 获取两条线的相交点 ，这里默认线就是直线，使得两条线变成无限大，获取相交点
    ''' </summary>
    ''' <param name="lin1">固定线</param>
    ''' <param name="lin2">扩展线</param>
    ''' <returns>焦点 这里的大点就是包含小点未相交的点，防止终端出现复式的情况</returns>
    Public Shared Function XYZTwoLinePointRound(ByVal lin1 As Line, ByVal lin2 As Line) As XYZ

        ' Works on fresh copies with every coordinate passed through CommonClass.ToReserveDecimals
        ' at 13 decimals, so the caller's lines are left bounded and unchanged. Both copies are
        ' made unbound, and CurveIntersectionPoint returns their first intersection or Nothing.
        Dim focPt As XYZ = Nothing
        Dim myLin1 As Line = Line.CreateBound(New XYZ(CommonClass.ToReserveDecimals(lin1.GetEndPoint(0).X, 13),
                         CommonClass.ToReserveDecimals(lin1.GetEndPoint(0).Y, 13),
           CommonClass.ToReserveDecimals(lin1.GetEndPoint(0).Z, 13)),
           New XYZ(CommonClass.ToReserveDecimals(lin1.GetEndPoint(1).X, 13),
                         CommonClass.ToReserveDecimals(lin1.GetEndPoint(1).Y, 13),
           CommonClass.ToReserveDecimals(lin1.GetEndPoint(1).Z, 13)))
        Dim myLin2 As Line = Line.CreateBound(New XYZ(CommonClass.ToReserveDecimals(lin2.GetEndPoint(0).X, 13),
                         CommonClass.ToReserveDecimals(lin2.GetEndPoint(0).Y, 13),
           CommonClass.ToReserveDecimals(lin2.GetEndPoint(0).Z, 13)),
           New XYZ(CommonClass.ToReserveDecimals(lin2.GetEndPoint(1).X, 13),
                         CommonClass.ToReserveDecimals(lin2.GetEndPoint(1).Y, 13),
           CommonClass.ToReserveDecimals(lin2.GetEndPoint(1).Z, 13)))
        Dim mycurveLin1 As Curve = myLin1
        Dim mycurveLin2 As Curve = myLin2
        mycurveLin1.MakeUnbound()
        mycurveLin2.MakeUnbound()
        Dim puPt As XYZ = CurveIntersectionPoint(mycurveLin1, mycurveLin2)
        If Not puPt Is Nothing Then
            focPt = puPt
        End If
        Return focPt
    End Function
    ''' <summary>
    ''' 根据固定的两个点，返回需要延伸的焦点 获取两条线的相交点 ，这里默认线就是直线，使得两条线变成无限大，获取相交点
    ''' </summary>
    ''' <param name="lin1">固定线</param>
    ''' <param name="lin2">扩展线</param>
    ''' <returns>焦点</returns>
    Public Shared Function XYZTwoLinePoint(ByVal lin1 As Line, ByVal lin2 As Line) As XYZ

        Dim focPt As XYZ = Nothing

        ' No copies are made here: mycurveLin1 and mycurveLin2 are the caller's own Line objects,
        ' so lin1 and lin2 are unbound after the call. XYZFocalPointLine passes lineList(0) each
        ' time, so that line is unbound from its first use on.
        Dim mycurveLin1 As Curve = lin1
        Dim mycurveLin2 As Curve = lin2
        mycurveLin1.MakeUnbound()
        mycurveLin2.MakeUnbound()
        Dim puPt As XYZ = CurveIntersectionPoint(mycurveLin1, mycurveLin2)
        If Not puPt Is Nothing Then
            focPt = puPt
        End If
        Return focPt
    End Function
    ''' <summary>
    ''' 根据线集合，获取焦点。这里默认是直线
    ''' </summary>
    ''' <param name="lineList">固定线的集合</param>
    Public Shared Function XYZFocalPointLine(ByVal lineList As List(Of Line)) As XYZ
        ' Intersects the first line with each later one as infinite lines and collects the points
        ' found; parallel pairs add nothing.
        Dim ptList As List(Of XYZ) = New List(Of XYZ)
        For i As Integer = 1 To lineList.Count - 1
            Dim pt As XYZ = XYZTwoLinePoint(lineList(0), lineList(i))
            If Not pt Is Nothing Then
                ptList.Add(pt)
            End If

        Next

        Dim focPointValue As XYZ = Nothing
        Dim countvalue As Integer = ptList.Count
        ' A single point is returned as is. With several, the loop keeps overwriting the result,
        ' so it ends as the midpoint of the last two points only; e.g. points A, B, C give (B + C)
        ' / 2. No points give Nothing.
        If countvalue = 1 Then
            focPointValue = ptList(0)
        Else
            For j As Integer = 0 To countvalue - 1
                If countvalue = j + 1 Then Exit For
                focPointValue = (ptList(j) + ptList(j + 1)) / 2
            Next
        End If

        Return focPointValue
    End Function
    Public Shared Function XYZFocalPointLine(ByVal lineList As List(Of Curve)) As XYZ
        ' Same as the Line overload, but each Curve is converted by CType to Line, so an arc or
        ' spline in the list throws InvalidCastException.
        Dim ptList As List(Of XYZ) = New List(Of XYZ)
        For i As Integer = 1 To lineList.Count - 1
            Dim pt As XYZ = XYZTwoLinePoint(CType(lineList(0), Line), CType(lineList(i), Line))
            If Not pt Is Nothing Then
                ptList.Add(pt)
            End If

        Next

        Dim focPointValue As XYZ = Nothing
        Dim countvalue As Integer = ptList.Count
        If countvalue = 1 Then
            focPointValue = ptList(0)
        Else
            For j As Integer = 0 To countvalue - 1
                If countvalue = j + 1 Then Exit For
                focPointValue = (ptList(j) + ptList(j + 1)) / 2
            Next
        End If

        Return focPointValue
    End Function
    ''' <summary>
    ''' 根据线集合，获取焦点。这里默认是直线,以单方向进行判断，
    ''' </summary>
    ''' <param name="lineList">固定线的集合</param>
    Public Shared Function XYZFocalPointRoundLine(ByVal lineList As List(Of Line)) As XYZ
        Dim focPt As XYZ = Nothing
        For i As Integer = 1 To lineList.Count - 1
            focPt = XYZTwoLinePointRound(lineList(0), lineList(i))
            If Not focPt Is Nothing Then
                Exit For
            End If
        Next

        Return focPt
    End Function
    ''' <summary>
    ''' 获取线的夹角
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal cur1 As MEPCurve, ByVal cur2 As MEPCurve) As Double
        ' Angle between the directions of the two location lines via AngleTo, from 0 to π, so
        ' opposite directions give π rather than 0. Both elements need straight location lines;
        ' for an arc, TryCast gives Nothing and reading Direction then fails.
        Dim angle As Double = 0.0
        Dim loa1 As LocationCurve = TryCast(cur1.Location, LocationCurve)
        Dim loa2 As LocationCurve = TryCast(cur2.Location, LocationCurve)
        Dim line1 As Curve = loa1.Curve
        Dim line2 As Curve = loa2.Curve
        Dim lin1 As XYZ = TryCast(line1, Line).Direction
        Dim lin2 As XYZ = TryCast(line2, Line).Direction

        angle = lin1.AngleTo(lin2)
        Return angle
    End Function
    ''' <summary>
    ''' 获取线的夹角
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal cur1 As LocationCurve, ByVal cur2 As LocationCurve) As Double
        Dim angle As Double = 0.0
        Dim line1 As Curve = cur1.Curve
        Dim line2 As Curve = cur2.Curve
        ' Same computation, taking the LocationCurve values directly.
        Dim lin1 As XYZ = TryCast(line1, Line).Direction
        Dim lin2 As XYZ = TryCast(line2, Line).Direction

        angle = lin1.AngleTo(lin2)
        Return angle
    End Function
    ''' <summary>
    ''' 获取平面上的一点与长度，法线，原点的延伸，比如一个点沿着xy平面延长或者缩小的点
    ''' </summary>
    ''' <param name="origin">原点</param>
    ''' <param name="normal">法线</param>
    ''' <param name="len">长度</param>
    Public Shared Function GetExpendPt(ByVal origin As XYZ, ByVal normal As XYZ, ByVal len As Double) As XYZ

        ' Moves origin by len along the normalised direction; normalising first makes len an
        ' absolute distance whatever the length of normal. Example: origin (0,0,0), normal (0,0,2)
        ' and len 3 give (0,0,3). A negative len moves the opposite way.
        Dim vtor As XYZ = normal.Normalize().Multiply(len)
        Return origin + vtor
    End Function


    ''' <summary>
    ''' 判断是否直线 true是
    ''' </summary>
    ''' <param name="angValue">默认0.01</param>
    Public Shared Function IsLineVertical(ByVal cur1 As MEPCurve, ByVal cur2 As MEPCurve,
                                          Optional ByVal angValue As Double = 0.01) As Boolean
        Dim angle As Double = GetLineAngle(cur1, cur2)
        ' True when the angle from GetLineAngle is within angValue radians of π/2, so the two
        ' lines are perpendicular. The default 0.01 rad is about 0.57°.
        If Math.Abs(Math.PI / 2 - angle) <= angValue Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 判断是否直线 true是
    ''' </summary>
    Public Shared Function IsLineVertical(ByVal cur1 As LocationCurve, ByVal cur2 As LocationCurve,
                                          Optional ByVal angValue As Double = 0.01) As Boolean
        Dim angle As Double = GetLineAngle(cur1, cur2)
        If Math.Abs(Math.PI / 2 - angle) <= angValue Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 判断Element 是否是点模型
    ''' </summary>
    Public Shared Function IsLocationPoint(ByVal elem As Element) As Boolean
        Dim locp As LocationPoint = TryCast(elem.Location, LocationPoint)
        Return Not locp Is Nothing
    End Function
    ''' <summary>
    ''' 获取位置线
    ''' </summary>
    Public Shared Function LocationCurveToLine(ByVal elem As Element) As Line
        ' Returns Nothing for point-placed elements and for location curves that are not lines,
        ' such as arcs.
        Dim locaCur As LocationCurve = TryCast(elem.Location, LocationCurve)
        If Not locaCur Is Nothing Then
            Return TryCast(locaCur.Curve, Line)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' 曲线相交点
    ''' </summary>
    Public Shared Function CurveIntersectionPoint(ByVal curve1 As Autodesk.Revit.DB.Curve,
        ByVal curve2 As Autodesk.Revit.DB.Curve) As Autodesk.Revit.DB.XYZ
        Dim interr As IntersectionResultArray = New IntersectionResultArray()

        Dim set1 As SetComparisonResult = curve1.Intersect(curve2, interr)
        Dim myXyz As XYZ = Nothing
        ' Any comparison result other than Disjoint with a non-empty array is accepted, so
        ' overlap, subset and equal cases all return the first reported point.
        If SetComparisonResult.Disjoint <> set1 AndAlso Not interr Is Nothing Then
            If Not interr.IsEmpty Then
                myXyz = interr.Item(0).XYZPoint
            End If
        End If
        Return myXyz
    End Function
    ''' <summary>
    ''' 环绕线相交的获取
    ''' </summary>
    ''' <param name="elem">周围的元素</param>
    ''' <param name="zgLine">修改的元素</param>
    Public Shared Function LineIntersectGeometry(ByVal doc As Document, ByVal elem As Element, ByVal zgLine As Line) As Line

        Dim targetLine As Line = Nothing
        Return targetLine
    End Function

    Private Shared Sub ForLine(ByRef lin As Line, ByVal lineList As List(Of Line))
        Dim ilinvalue As Integer = 0
        Dim myLin As Line = lin
        Dim newlineList = New List(Of Line)
        For ilinvalue = 0 To lineList.Count - 1
            Dim newLin As Line = TwoLineAdd(myLin, lineList(ilinvalue))
            If Not newLin Is Nothing Then
                newlineList.Add(lineList(ilinvalue))
                lin = newLin
            End If
        Next
        If newlineList.Count < 0 Then
            ForLine(lin, newlineList)
        End If
    End Sub

    ''' <summary>
    ''' Joins two lines that share one endpoint within 0.0001 ft into a line between their other
    ''' ends. Two lines with the same start and the same end give Nothing, as do lines with no
    ''' shared endpoint. Example: (0,0,0)-(1,0,0) and (1,0,0)-(3,0,0) give (0,0,0)-(3,0,0).
    ''' </summary>
    Private Shared Function TwoLineAdd(ByVal lin1 As Line, ByVal lin2 As Line) As Line
        Dim myLine As Line = Nothing
        Dim xyz1 As XYZ = Nothing
        Dim xyz2 As XYZ = Nothing
        If IsIdenticalXYZ(lin1.GetEndPoint(0), lin2.GetEndPoint(0)) And
            IsIdenticalXYZ(lin1.GetEndPoint(1), lin2.GetEndPoint(1)) Then

            Return myLine
        End If
        ' The four endpoint pairings are tested in turn, and the first shared pair decides which
        ' far ends form the new line.
        If IsIdenticalXYZ(lin1.GetEndPoint(0), lin2.GetEndPoint(0)) Then
            xyz1 = lin1.GetEndPoint(1)
            xyz2 = lin2.GetEndPoint(1)
        ElseIf IsIdenticalXYZ(lin1.GetEndPoint(0), lin2.GetEndPoint(1)) Then
            xyz1 = lin1.GetEndPoint(1)
            xyz2 = lin2.GetEndPoint(0)
        ElseIf IsIdenticalXYZ(lin1.GetEndPoint(1), lin2.GetEndPoint(0)) Then
            xyz1 = lin1.GetEndPoint(0)
            xyz2 = lin2.GetEndPoint(1)
        ElseIf IsIdenticalXYZ(lin1.GetEndPoint(1), lin2.GetEndPoint(1)) Then
            xyz1 = lin1.GetEndPoint(0)
            xyz2 = lin2.GetEndPoint(0)
        End If
        If Not xyz1 Is Nothing And Not xyz2 Is Nothing Then
            myLine = Line.CreateBound(xyz1, xyz2)
        End If
        Return myLine
    End Function
    ''' <summary>
    ''' 几何平行线
    ''' </summary>
    ''' <param name="elem">修改的元素</param>
    ''' <param name="zxLine">周围的元素中心线</param>
    Public Shared Function GeometryParallelLine(ByVal elem As Element, ByVal zxLine As Line) As Line

        ' Builds a line for the two-point element elem, aligned with the neighbour centreline
        ' zxLine. LineNearbyPt sorts elem's endpoints into nearXYZ1, the one nearer zxLine, and
        ' nearXYZ3, the farther one.
        Dim targetLine As Line = Nothing

        Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)

        Dim zxXYZList As List(Of XYZ) = New List(Of XYZ)
        '需要获取的模型
        zxXYZList.Add(zxLine.GetEndPoint(0))
        zxXYZList.Add(zxLine.GetEndPoint(1))

        '求距离辅助线最近模型中心线的点
        Dim nearXYZ1 As XYZ = Nothing
        Dim nearXYZ2 As XYZ = Nothing
        Dim nearXYZ3 As XYZ = Nothing

        Dim myLine As Line = GetLineModel(elem)
        Dim findXYZ As XYZ = Nothing
        LineNearbyPt(zxLine, myLine, False, nearXYZ1, nearXYZ3)
        PointLineClass.LineNearbyPt(zxLine, nearXYZ1, findXYZ, nearXYZ2)

        If Not nearXYZ1 Is Nothing Then
            ' When the far end already lies on the centreline, as PointLineClass.IsXYZInLine
            ' judges it, elem's own line is used unchanged.
            If PointLineClass.IsXYZInLine(zxLine, nearXYZ3, True) Then
                targetLine = myLine
            Else
                ' Otherwise the centreline is shifted by the far-minus-near vector, the near end
                ' is projected onto the shifted copy, and the result runs from that projection to
                ' the far end. Example: zxLine (-5,0,0)-(5,0,0), near (0,0,0), far (1,2,0). The
                ' shifted copy runs along y = 2, the projection is (0,2,0), and the result is
                ' (0,2,0)-(1,2,0), parallel to zxLine.
                Dim xyzValue As XYZ = nearXYZ3 - nearXYZ1
                Dim cur1 As Curve = zxLine.CreateTransformed(Autodesk.Revit.DB.Transform.CreateTranslation(xyzValue))
                Dim interaction As IntersectionResult = cur1.Project(nearXYZ1)
                If Not interaction.XYZPoint Is Nothing Then
                    targetLine = Line.CreateBound(interaction.XYZPoint, nearXYZ3)
                Else
                    targetLine = myLine
                End If
            End If

        Else
            targetLine = myLine
        End If
        Return targetLine
    End Function
    ''' <summary>
    ''' 几何平行线
    ''' </summary>
    ''' <param name="elem">修改的元素</param>
    ''' <param name="zxElemLine">周围的元素中心线</param>
    Public Shared Function GeometryParallelLine(ByVal elem As Element, ByVal zxElemLine As Element) As Line

        ' Uses the other element's two-point line from GetLineModel as the centreline.
        Dim targetLine As Line = GetLineModel(zxElemLine)
        Return GeometryParallelLine(elem, targetLine)
    End Function
    ''' <summary>
    ''' 根据3点确定平面内线之间的焦点 已经修复，这里已经通过3个平面方程式修复为投影当前平面后计算焦点
    ''' </summary>
    ''' <param name="lineList">相似平行线 考虑管件的面和管道线的面可能不是同一个面，所以这里需要转化为同一个平面才可以正常计算焦点</param>
    ''' <returns>焦点</returns>
    Public Shared Function WithThePlaneLine(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ, ByVal lineList As List(Of Line)) As XYZ
        ' The plane normal is the cross product of pt2 − pt1 and pt3 − pt1. If all its components
        ' round to 0 at 10 decimals, the points are collinear, no plane exists, and Nothing is
        ' returned. Example: (0,0,0), (1,0,0), (0,1,0) give the normal (0,0,1), the plane z = 0.
        Dim myXYZ As XYZ = Nothing
        Dim zvt As XYZ = pt2 - pt1
        Dim zyvt As XYZ = pt3 - pt1
        Dim myvt As XYZ = zvt.CrossProduct(zyvt)
        If CommonClass.ToReserveDecimals(myvt.X, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Y, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Z, 10) <> 0 Then
            Dim newlineList As List(Of Line) = New List(Of Line)
            Dim trans As PlaneLineOperation = New PlaneLineOperation(pt1, pt2, pt3)
            ' Each line goes through GetLineToPlane of a PlaneLineOperation built from the three
            ' points, and Nothing results are dropped. If that throws, the partial list is
            ' discarded and the original lines are intersected instead.
            Try
                For Each lin As Line In lineList
                    Dim newline As Line = trans.GetLineToPlane(lin)
                    If Not newline Is Nothing Then
                        newlineList.Add(newline)
                    End If
                Next
            Catch ex As Exception
                newlineList = lineList
            End Try

            ' XYZFocalPointLine returns the single intersection, or the midpoint of the last two
            ' intersections found with the first line.
            myXYZ = XYZFocalPointLine(newlineList)
        Else
            Return myXYZ
        End If
        Return myXYZ
    End Function
    ''' <summary>
    ''' 根据3点确定平面内线之间的焦点 已经修复，这里已经通过3个平面方程式修复为投影当前平面后计算焦点
    ''' </summary>
    ''' <param name="lineList">相似平行线 考虑管件的面和管道线的面可能不是同一个面，所以这里需要转化为同一个平面才可以正常计算焦点</param>
    ''' <returns>焦点</returns>
    Public Shared Function WithThePlaneLineNormalize(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ, ByVal lineList As List(Of Line)) As XYZ
        ' Axis-aligned variant: only planes whose unit normal has a component exactly equal to 1
        ' or −1, i.e. planes perpendicular to X, Y or Z, produce lines. Any other plane adds none
        ' and returns Nothing. The lines are flattened by zeroing that coordinate and intersected,
        ' and the coordinate is then restored from orPt.
        Dim myXYZ As XYZ = Nothing
        Dim zvt As XYZ = (pt2 - pt1).Normalize
        Dim zyvt As XYZ = (pt3 - pt1).Normalize
        Dim myvt As XYZ = zvt.CrossProduct(zyvt).Normalize
        If CommonClass.ToReserveDecimals(myvt.X, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Y, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Z, 10) <> 0 Then
            Dim newlineList As List(Of Line) = New List(Of Line)
            Dim axis As XYZ = myvt.Normalize
            Dim orPt As Double = 0
            For Each lin As Line In lineList
                Dim liptcur1 As XYZ = Nothing
                Dim liptcur2 As XYZ = Nothing
                ' The comparison is exact, so a normal such as (0, 0, 0.9999999999) left by
                ' rounding is not recognised.
                If axis.X = 1 OrElse axis.X = -1 Then
                    liptcur1 = New XYZ(0, lin.GetEndPoint(0).Y, lin.GetEndPoint(0).Z)
                    liptcur2 = New XYZ(0, lin.GetEndPoint(1).Y, lin.GetEndPoint(1).Z)
                    ' orPt is overwritten for each line, so the restored coordinate is the
                    ' start-point value of the last line in the list.
                    orPt = lin.GetEndPoint(0).X
                    newlineList.Add(Line.CreateBound(liptcur1, liptcur2))
                ElseIf axis.Y = 1 OrElse axis.Y = -1 Then
                    liptcur1 = New XYZ(lin.GetEndPoint(0).X, 0, lin.GetEndPoint(0).Z)
                    liptcur2 = New XYZ(lin.GetEndPoint(1).X, 0, lin.GetEndPoint(1).Z)
                    orPt = lin.GetEndPoint(0).Y
                    newlineList.Add(Line.CreateBound(liptcur1, liptcur2))
                ElseIf axis.Z = 1 OrElse axis.Z = -1 Then
                    liptcur1 = New XYZ(lin.GetEndPoint(0).X, lin.GetEndPoint(0).Y, 0)
                    liptcur2 = New XYZ(lin.GetEndPoint(1).X, lin.GetEndPoint(1).Y, 0)
                    orPt = lin.GetEndPoint(0).Z
                    newlineList.Add(Line.CreateBound(liptcur1, liptcur2))
                End If
            Next

            ' Example: three points on z = 2 give the normal (0,0,±1). The lines are flattened to
            ' z = 0 and intersected at (x, y, 0), and the method returns (x, y, orPt).
            If newlineList.Count > 1 Then
                Dim focalXyz As XYZ = XYZFocalPointLine(newlineList)
                If focalXyz Is Nothing Then
                    myXYZ = Nothing
                ElseIf axis.X = 1 OrElse axis.X = -1 Then
                    myXYZ = New XYZ(orPt, focalXyz.Y, focalXyz.Z)
                ElseIf axis.Y = 1 OrElse axis.Y = -1 Then
                    myXYZ = New XYZ(focalXyz.X, orPt, focalXyz.Z)
                ElseIf axis.Z = 1 OrElse axis.Z = -1 Then
                    myXYZ = New XYZ(focalXyz.X, focalXyz.Y, orPt)
                End If
            End If

        End If
        Return myXYZ
    End Function

    ''' <summary>
    ''' 根据3点确定平面内线之间的焦点
    ''' </summary>
    ''' <param name="lineList">相似平行线 考虑管件的面和管道线的面可能不是同一个面，所以这里需要转化为同一个平面才可以正常计算焦点</param>
    ''' <param name="axis">轴线</param>
    ''' <param name="origin">原点</param>
    ''' <returns>焦点</returns>
    Public Shared Function WithThePlaneLine(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ, ByVal lineList As List(Of Line),
                                            ByVal axis As XYZ, ByVal origin As XYZ) As XYZ
        ' Performs the same projection and intersection as the four-argument WithThePlaneLine, but
        ' without the Try, so an exception from GetLineToPlane reaches the caller.
        Dim myXYZ As XYZ = Nothing
        Dim zvt As XYZ = pt2 - pt1
        Dim zyvt As XYZ = pt3 - pt1
        Dim myvt As XYZ = zvt.CrossProduct(zyvt)
        If CommonClass.ToReserveDecimals(myvt.X, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Y, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Z, 10) <> 0 Then
            Dim newlineList As List(Of Line) = New List(Of Line)
            Dim trans As PlaneLineOperation = New PlaneLineOperation(pt1, pt2, pt3)

            For Each lin As Line In lineList
                Dim newline As Line = trans.GetLineToPlane(lin)
                If Not newline Is Nothing Then
                    newlineList.Add(newline)
                End If

            Next
            myXYZ = XYZFocalPointLine(newlineList)
        Else
            Return myXYZ
        End If
        Return myXYZ
    End Function
    ''' <summary>
    ''' 根据线将平面转成平行线之后，求当前平面以pt1为Z轴的线，axisStr轴限制，一旦平面存在相同的轴则忽略
    ''' </summary>
    ''' <param name="lineList">相似平行线 考虑管件的面和管道线的面可能不是同一个面，所以这里需要转化为同一个平面才可以正常计算焦点</param>
    ''' <param name="axis">轴向</param>
    ''' <param name="origin">原点</param>
    ''' <param name="axisStr">可为空，默认为空 ，传入x y z </param>
    ''' <returns>焦点</returns>
    Public Shared Function WithThePlaneLinePt1(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ, ByVal lineList As List(Of Line),
                                            ByVal axis As XYZ, ByVal origin As XYZ, Optional ByVal axisStr As String = "") As XYZ
        ' Works like WithThePlaneLine, then optionally replaces one coordinate of the result with
        ' pt1's; axisStr "x"/"X", "y"/"Y" or "z"/"Z" picks which. Example: result (3,4,5), pt1
        ' (0,0,9) and axisStr "z" give (3,4,9). Other strings, or a Nothing result, leave the
        ' value unchanged.
        Dim myXYZ As XYZ = Nothing
        Dim zvt As XYZ = pt2 - pt1
        Dim zyvt As XYZ = pt3 - pt1
        Dim myvt As XYZ = zvt.CrossProduct(zyvt)
        If CommonClass.ToReserveDecimals(myvt.X, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Y, 10) <> 0 OrElse CommonClass.ToReserveDecimals(myvt.Z, 10) <> 0 Then
            Dim newlineList As List(Of Line) = New List(Of Line)
            Dim trans As PlaneLineOperation = New PlaneLineOperation(pt1, pt2, pt3)

            For Each lin As Line In lineList
                Dim newline As Line = trans.GetLineToPlane(lin)
                If Not newline Is Nothing Then
                    newlineList.Add(newline)
                End If

            Next
            myXYZ = XYZFocalPointLine(newlineList)

            If Not String.IsNullOrEmpty(axisStr) AndAlso Not myXYZ Is Nothing Then
                Select Case axisStr
                    Case "x", "X"
                        myXYZ = New XYZ(pt1.X, myXYZ.Y, myXYZ.Z)
                    Case "y", "Y"
                        myXYZ = New XYZ(myXYZ.X, pt1.Y, myXYZ.Z)
                    Case "z", "Z"
                        myXYZ = New XYZ(myXYZ.X, myXYZ.Y, pt1.Z)
                End Select
            End If
        Else
            Return myXYZ
        End If
        Return myXYZ
    End Function

    ''' <summary>
    ''' 获取原线的延伸线，根据一条线的最近点获取的原线
    ''' </summary>
    Public Shared Function GetOriginalExtendedLine(ByVal lin As Curve, ByVal otherLine As Curve) As Line

        ' One end is otherLine's endpoint nearer to lin. The other is the foot of the
        ' perpendicular from otherLine's far endpoint onto lin, taken as infinite. Example: lin
        ' (0,0,0)-(10,0,0) and otherLine (2,1,0)-(2,5,0) give near end (2,1,0); the far end
        ' (2,5,0) projects to (2,0,0), so the result is (2,1,0)-(2,0,0).
        Dim zjPt As XYZ = Nothing
        Dim zyPt As XYZ = Nothing
        LineNearbyPt(lin, otherLine, False, zjPt, zyPt)
        Dim vertLine As XYZ = GetLineVerticalPt(lin, zyPt)
        Return Line.CreateBound(zjPt, vertLine)
    End Function

    ''' <summary>
    ''' 判断一个点是否在一条线上 true点在线上
    ''' </summary>
    Public Shared Function IsPointLine(ByVal point As XYZ, ByVal lin As Line) As Boolean
        ' The distance is measured to the bounded segment, so a point on the extension beyond an
        ' end is farther than 0.00001 ft and returns False; IsPointExtensionLine covers that case.
        Dim mycureLine As Curve = lin
        Dim dis As Double = mycureLine.Distance(point)
        If dis < 0.00001 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 判断一个点是否在一条线的延长线或者副线上 true点在线上
    ''' </summary>
    Public Shared Function IsPointExtensionLine(ByVal point As XYZ, ByVal lin As Line) As Boolean
        Dim isValue As Boolean = False
        ' For a point off the segment, two unbound lines are drawn from the point to each end, and
        ' Revit reports Equal when they coincide, i.e. when the point is collinear with the
        ' segment. Example: segment (0,0,0)-(1,0,0) and point (3,0,0) give two copies of the X
        ' axis, so True. Point (3,1,0) gives two crossing lines, so False.
        If Not IsPointLine(point, lin) Then
            Dim lin1 As Line = Line.CreateBound(point, lin.GetEndPoint(0))
            Dim lin2 As Line = Line.CreateBound(point, lin.GetEndPoint(1))
            Dim revpt1 As Curve = lin1
            Dim revpt2 As Curve = lin2
            revpt1.MakeUnbound()
            revpt2.MakeUnbound()
            Dim inter As IntersectionResultArray = New IntersectionResultArray()
            Dim revO As SetComparisonResult = revpt1.Intersect(revpt2, inter)
            Dim myXyz As XYZ = Nothing
            If SetComparisonResult.Equal = revO Then
                isValue = True
            End If
        Else
            isValue = True
        End If

        Return isValue
    End Function
    ''' <summary>
    ''' 获取两个xyz集合中与第二个集合的连接点
    ''' </summary>
    ''' <param name="xyzList">第一个集合</param>
    ''' <param name="pipeXYZList">第二个集合</param>
    Public Shared Function SamePointXYZ(ByVal xyzList As List(Of XYZ), ByVal pipeXYZList As List(Of XYZ), Optional ByVal distance As Double = 0.0001) As XYZ
        ' Exit For leaves only the inner loop, so the outer loop continues and a later match
        ' overwrites an earlier one. The result is the pipeXYZList point matched by the last
        ' xyzList entry that has a match, or Nothing.
        Dim myXyz As XYZ = Nothing
        For Each xyz1 As XYZ In xyzList
            For Each xyz2 As XYZ In pipeXYZList
                If IsIdenticalXYZ(xyz1, xyz2, distance) Then
                    myXyz = xyz2
                    Exit For
                End If
            Next
        Next
        Return myXyz
    End Function
    ''' <summary>
    ''' 获取xyz集合中与第二个集合的连接点
    ''' </summary>
    ''' <param name="xyz">第一个</param>
    ''' <param name="xyzList">第二个集合</param>
    Public Shared Function SamePointXYZ(ByVal xyz As XYZ, ByVal xyzList As List(Of XYZ), Optional ByVal distance As Double = 0.0001) As XYZ
        ' Returns the input xyz itself, not the matching list point, once a list point lies within
        ' distance.
        Dim myXyz As XYZ = Nothing
        For Each xyz2 As XYZ In xyzList
            If IsIdenticalXYZ(xyz2, xyz, distance) Then
                myXyz = xyz
                Exit For
            End If
        Next
        Return myXyz
    End Function
    ''' <summary>
    ''' 获取xyz与第二个集合的连接点
    ''' </summary>
    ''' <param name="xyz">第一个</param>
    ''' <param name="elem">第二个元素</param>
    Public Shared Function SamePointXYZ(ByVal xyz As XYZ, ByVal elem As Element) As XYZ
        ' Checks xyz against the element's points from GetElementXYZ with the default 0.0001 ft
        ' tolerance and returns xyz itself on a match.
        Dim myXyz As XYZ = Nothing
        Dim xyzList As List(Of XYZ) = GetElementXYZ(elem)
        For Each xyz2 As XYZ In xyzList
            If IsIdenticalXYZ(xyz2, xyz) Then
                myXyz = xyz
                Exit For
            End If
        Next
        Return myXyz
    End Function
    ''' <summary>
    ''' 获取两个集合的连接点
    ''' </summary>
    ''' <param name="xyzList">第一个集合</param>
    ''' <param name="elem">第二个元素</param>
    Public Shared Function SamePointXYZ(ByVal xyzList As List(Of XYZ), ByVal elem As Element) As XYZ
        ' List-against-element form: it returns the element's point, and as in the list overload,
        ' the last xyzList entry with a match decides.
        Dim myXyz As XYZ = Nothing
        Dim pteleList As List(Of XYZ) = GetElementXYZ(elem)
        For Each pt As XYZ In xyzList
            For Each xyz2 As XYZ In pteleList
                If IsIdenticalXYZ(pt, xyz2) Then
                    myXyz = xyz2
                    Exit For
                End If
            Next
        Next
        Return myXyz
    End Function

    ''' <summary>
    ''' 什么平面轴
    ''' </summary>
    Public Shared Function PlaneAxis(ByVal x1 As XYZ, ByVal x2 As XYZ) As XYZ
        ' Returns the unit axis of the first coordinate, checked in the order Z, X, Y, that is
        ' equal within 1e-12 ft for both points, i.e. the normal of an axis plane containing both.
        ' Example: (0,0,1) and (5,3,1) give (0,0,1), and (0,0,0)-(0,0,5) gives (1,0,0). Points
        ' differing on every axis give (0,0,0).
        Dim xValue As Integer = 0
        Dim yValue As Integer = 0
        Dim zValue As Integer = 0
        Dim xAxis As Double = Math.Abs(x1.X - x2.X)
        Dim yAxis As Double = Math.Abs(x1.Y - x2.Y)
        Dim zAxis As Double = Math.Abs(x1.Z - x2.Z)
        If zAxis < 0.000000000001 Then
            zValue = 1
        ElseIf xAxis < 0.000000000001 Then
            xValue = 1
        ElseIf yAxis < 0.000000000001 Then
            yValue = 1
        End If
        Return New XYZ(xValue, yValue, zValue)
    End Function

    ''' <summary>
    ''' 将线模型转化为真实的线
    ''' </summary>
    Public Shared Function ToLineByCuver(ByVal cur As Curve) As Line
        ' Keeps only the end points, so an arc becomes its chord.
        Return Line.CreateBound(cur.GetEndPoint(0), cur.GetEndPoint(1))
    End Function
    ''' <summary>
    ''' 获取线的垂点
    ''' </summary>
    ''' <param name="cur">原线</param>
    ''' <param name="vPt">垂点</param>
    ''' <returns>返回垂点</returns>
    Public Shared Function GetLineVerticalPt(ByVal cur As Curve, ByVal vPt As XYZ) As XYZ
        ' Foot of the perpendicular from vPt onto the infinite line through cur's end points.
        ' Example: cur (0,0,0)-(1,0,0) and vPt (5,2,0) give (5,0,0), which lies outside the
        ' original segment.
        Dim mLine As Line = ToLineByCuver(cur)
        If mLine.IsBound Then
            mLine.MakeUnbound()
        End If
        Dim referArr As IntersectionResult = mLine.Project(vPt)
        Return referArr.XYZPoint
    End Function
    ''' <summary>
    ''' 让index1的线垂直于另外的线，index2不变，只变动index1
    ''' </summary>
    ''' <param name="isExtend">是否无限  False，代表线不会无限长</param>
    Public Shared Sub LineNearbyPt(ByVal cur1 As Curve, ByVal cur2 As Curve,
                                        ByVal isExtend As Boolean, ByRef zjPt As XYZ, ByRef zyPt As XYZ)
        ' Sorts cur2's end points by distance to cur1's chord, unbounded when isExtend is True:
        ' zjPt gets the nearer one and zyPt the farther. Neither curve is altered. On a tie, end 1
        ' becomes zjPt.
        Dim zjpt1 As XYZ = Nothing
        Dim zyyst As XYZ = Nothing
        Dim dLine As Line = Line.CreateBound(cur1.GetEndPoint(0), cur1.GetEndPoint(1))
        If isExtend Then
            dLine.MakeUnbound()
        End If
        If dLine.Distance(cur2.GetEndPoint(1)) > dLine.Distance(cur2.GetEndPoint(0)) Then
            zjpt1 = cur2.GetEndPoint(0)
            zyyst = cur2.GetEndPoint(1)
        Else
            zjpt1 = cur2.GetEndPoint(1)
            zyyst = cur2.GetEndPoint(0)
        End If

        zjPt = zjpt1
        zyPt = zyyst
    End Sub
    ''' <summary>
    ''' 判断风管是圆形 true 是
    ''' </summary>
    Public Shared Function DuctIsCircular(ByVal elem As Element) As Boolean
        ' Treats an element carrying RBS_CURVE_DIAMETER_PARAM as round without reading the
        ' parameter's value.
        Dim isValue As Boolean = False
        If Not elem.Parameter(BuiltInParameter.RBS_CURVE_DIAMETER_PARAM) Is Nothing Then
            isValue = True
        End If
        Return isValue
    End Function
    ''' <summary>
    ''' 是否圆形
    ''' </summary>
    Public Shared Function DuctIsCircular(ByVal elem As Element, ByVal doc As Document) As Boolean
        ' Relies on the type-name check below, so it returns True only for type names classified
        ' as "圆形".
        Dim isValue As Boolean = False
        If DuctIsRectangularOrCircularOrOval(elem, doc).Equals("圆形") Then
            isValue = True
        End If
        Return isValue
    End Function

    ''' <summary>
    ''' Classifies a duct by keywords in its type name, Chinese or English, and returns "" when none
    ''' match. "椭圆形" is tested before "圆形" because the former contains the latter; reordering the
    ''' tests would turn oval types into round ones. Example: a type name containing "Oval" gives
    ''' "椭圆形".
    ''' </summary>
    Public Shared Function DuctIsRectangularOrCircularOrOval(ByVal elem As Element, ByVal doc As Document) As String
        Dim strValue As String = ""
        Dim ducTypeElem As Element = doc.GetElement(elem.GetTypeId)
        Dim stvalue As String = ducTypeElem.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString
        If stvalue.Contains("矩形") OrElse stvalue.Contains("Rectangular") Then
            strValue = "矩形"
        ElseIf stvalue.Contains("椭圆形") OrElse stvalue.Contains("Oval") Then
            strValue = "椭圆形"
        ElseIf stvalue.Contains("圆形") OrElse stvalue.Contains("Circular") Then
            strValue = "圆形"
        End If
        Return strValue
    End Function

End Class
