' Fills the shared property dictionary of a BaseProperty with geometry and material values for one
' Revit MEP element, picking the set of values by the element's classification name. It first
' parses the element's calculated size into a width, a height and their numeric forms, then
' branches on the classification and adds keys such as diameter, wall thickness, section shape,
' area, perimeter, material and serial number. Values come from the element's parameters, its
' connectors, connected elements, project calculation tables and the defaults in parType, in a
' fixed fallback order per branch. Later steps in a branch read back keys written by earlier ones,
' so the order of additions matters.
Imports PeltaTia
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzRevitBase
Imports RaldaZa.AzCommon3D
Imports Autodesk.Revit.DB

Partial Public Class BaseProperty

#Region "根据参数类型名赋值"
    ''' <summary>
    ''' 根据参数类型名赋值
    ''' </summary>
    ''' <param name="elem">元素</param>
    ''' <param name="parType">参数类型</param>
    Private Sub GetCptTypeNameByProperty(ByVal elem As Element, ByVal parType As RaldaZa.Az3D.Base.ParamType)
        ' The classification name must already be in the dictionary before this method runs; it
        ' alone decides which branch below executes.
        Dim cptTypeName As String = mPropertyValueDictionary(AppConst.PropertyEnum.分类名称.ToString).ToString
        Dim 系统分类name As String = ""
        Dim 系统分类 As String = ""

        Dim pipeSysType As String = mPropertyOperate.GetPropertyValue(elem, AppConst.BuiltInPara.流量)
        Dim pipeSysTable = Nothing
        If pipeSysTable IsNot Nothing Then
            系统分类name = pipeSysTable.pipeSysTypeName
            系统分类 = pipeSysTable.系统分类
        End If
        ' The size strings and their parsed numbers are shared by most branches below; they stay
        ' empty or zero when the element has no calculated size parameter.
        Dim 大小 As String = ""
        Dim 大小Width = ""
        Dim 大小Height = ""
        ' res starts True, so an element without a readable size takes the rectangular paths
        ' below, with empty width and height strings and zero numbers.
        Dim 管径小 As Double = 0 : Dim 管径大 As Double = 0 : Dim res As Boolean = True
        Dim mType = elem.Parameter(BuiltInParameter.RBS_CALCULATED_SIZE)
        If mType IsNot Nothing Then
            大小 = elem.Parameter(BuiltInParameter.RBS_CALCULATED_SIZE).AsString
            ' For a rectangular size the helper fills width and height; when it returns False the
            ' single diameter is left in the width slot, which is why round branches below use
            ' 大小Width and 管径小 as the diameter.
            If Not String.IsNullOrEmpty(大小) Then
                res = PipeElemCommonClass.GetSizeWidthAndHeighOrDiameter(大小, 大小Width, 大小Height)
                大小Width = 大小Width.Replace(AppConst.SpecialString.毫米, "")
                大小Height = 大小Height.Replace(AppConst.SpecialString.毫米, "") '删掉mm便于后期计算
                大小Width = 大小Width.Trim()
                大小Height = 大小Height.Trim()
                ' TryParse leaves 0 when the trimmed text is not a number, so bad size text gives
                ' zero areas and perimeters rather than an error.
                Double.TryParse(大小Width, 管径小)
                Double.TryParse(大小Height, 管径大)
            End If
        End If

        ' Each branch adds its own keys for its classification; a name that matches no case adds
        ' nothing beyond what was already in the dictionary.
        Select Case cptTypeName
            Case "管道"  '管道与管件
                Dim pipeTypeCross As String = PipeElemCommonClass.PipeTypeCross(elem)
                mPropertyValueDictionary.Add("管道类型", pipeTypeCross)
                Dim Diametre As String = GetElemParameterObject(elem, BuiltInParameter.RBS_PIPE_INNER_DIAM_PARAM)
                Dim pipeDiameter1 As Object = GetElemParameterObject(elem, BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
                ' The inner diameter is only stored when the parameter has text; the wall
                ' thickness step below depends on this key existing.
                If Not String.IsNullOrEmpty(Diametre) Then
                    Dim d = CommonClass.ToExtractNumber(Diametre, AppConst.SpecialString.毫米)
                    ' The number extracted from the text, minus its millimetre suffix, is scaled
                    ' by _millimeterFactor and rounded to m_ToFixed decimals.
                    AddPropertyValueDictionary("管内径", CStr(Math.Round(d * _millimeterFactor, m_ToFixed)))
                End If

                ' The material comes first from the element itself and falls back to the parType
                ' value when that is empty.
                Dim pipeMaterials As String = GetPipeMaterials(elem)

                If String.IsNullOrEmpty(pipeMaterials) Then
                    pipeMaterials = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管材.ToString(), "", False)
                End If

                Dim parPipeDiameter As String = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.管径.ToString())

                '如果直接取管径参数没取到'
                Dim pipeNiuConvertStandards = 0.0
                If String.IsNullOrEmpty(parPipeDiameter) Then
                    ' With no diameter property, the nominal diameter is looked up in the
                    ' project's conduit diameter table by material and the integer inner diameter;
                    ' a result of -1 means no match.
                    pipeNiuConvertStandards = ComponentMethod.GetPipeDiameterMapping(CType(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.ConduitDiameter, pipeMaterials, CInt(Val(Diametre) * _millimeterFactor), False)

                    If String.IsNullOrEmpty(CStr(pipeNiuConvertStandards)) OrElse pipeNiuConvertStandards = -1 Then
                        ' On no match, the outer diameter parameter is converted the same way as
                        ' the inner diameter instead.
                        Dim n = CommonClass.ToExtractNumber(CStr(pipeDiameter1), AppConst.SpecialString.毫米)
                        pipeNiuConvertStandards = Math.Round(n * _millimeterFactor, m_ToFixed)
                    End If
                    ' Storing the numeric result back into pipeDiameter1 makes the wall thickness
                    ' check below see a non-empty value.
                    pipeDiameter1 = pipeNiuConvertStandards
                    AddPropertyValueDictionary(AppConst.PropertyEnum.管径.ToString(), CStr(pipeNiuConvertStandards))
                Else
                    '如果取到则直接将管径属性添加到字典'
                    AddPropertyValueDictionary(AppConst.PropertyEnum.管径.ToString(), parPipeDiameter)
                End If

                If Not String.IsNullOrEmpty(Diametre) AndAlso Not String.IsNullOrEmpty(CStr(pipeDiameter1)) Then

                    ' Both values are read back from keys added above, so this relies on the inner
                    ' diameter having been stored, which the Diametre check guarantees.
                    Dim Pipe_thickness As Double = mPropertyValueDictionary(AppConst.PropertyEnum.管内径.ToString())
                    Dim PipeDiameter As Double = mPropertyValueDictionary(AppConst.PropertyEnum.管径.ToString())
                    ' Wall thickness is half the difference of outer and inner diameter; for
                    ' example 110 and 100 give (110 - 100) / 2 = 5.
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.管壁厚.ToString(), CStr(Math.Round((PipeDiameter - Pipe_thickness) / 2, m_ToFixed)))

                Else
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.管壁厚.ToString(), AppConst.SpecialString.默认值)
                End If

                mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.管材.ToString(), pipeMaterials)
                ' A default connection type is chosen from the system type, the material and the
                ' size; it is passed to GetParTypeValue as the value to use when the element sets
                ' none.
                Dim ConnectType = CType(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.ConduitConnect.GetConnectType(CType(EnumHelp.GetEnumToValue(Of AzSystemType)(系统分类), AzSystemType), pipeMaterials, CDbl(大小Width))
                '设置连接方式'
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.连接方式.ToString(), GetParTypeValue(elem, parType, AppConst.PropertyEnum.连接方式.ToString(), ConnectType, True))

                ' Serial number fallback order: the element's own property, then a built-in
                ' parameter with its millimetre suffix removed, then the parType default, and
                ' finally the shared default string.
                Dim serial_number = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.序号.ToString())
                If String.IsNullOrEmpty(serial_number) Then
                    serial_number = GetElemParameterValueString(elem, CType(-1150431, BuiltInParameter))
                    If Not String.IsNullOrEmpty(serial_number) Then serial_number = CommonClass.ToExtractNumber(serial_number, AppConst.SpecialString.毫米)
                End If

                If String.IsNullOrEmpty(serial_number) Then
                    Dim param = parType.ParamPropertyList.FirstOrDefault(Function(x) x.Name = AppConst.PropertyEnum.序号.ToString())
                    If param IsNot Nothing Then serial_number = param.DefaultValue
                End If

                If String.IsNullOrEmpty(serial_number) Then serial_number = AppConst.SpecialString.默认值
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.序号.ToString(), serial_number)

            Case "软管" '软管'

                Dim Diametre As String = GetElemParameterObject(elem, BuiltInParameter.RBS_PIPE_INNER_DIAM_PARAM)
                Dim pipeDiameter1 As String = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.管径.ToString())
                If String.IsNullOrEmpty(pipeDiameter1) Then pipeDiameter1 = GetElemParameterObject(elem, BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
                ' Flexible pipe values are only computed when both inner and outer diameter texts
                ' exist; otherwise only the default wall thickness is stored.
                If Not String.IsNullOrEmpty(Diametre) AndAlso Not String.IsNullOrEmpty(pipeDiameter1) Then
                    Dim DNi = CommonClass.ToExtractNumber(Diametre, AppConst.SpecialString.毫米)
                    Dim DNo = CommonClass.ToExtractNumber(pipeDiameter1, AppConst.SpecialString.毫米)
                    ' For example an outer 32 and inner 25 give a wall thickness of (32 - 25) / 2
                    ' = 3.5, before the millimetre factor and rounding.
                    AddPropertyValueDictionary(AppConst.PropertyEnum.管壁厚.ToString(), CStr(Math.Round((DNo - DNi) / 2 * _millimeterFactor, m_ToFixed)))
                    AddPropertyValueDictionary(AppConst.PropertyEnum.管径.ToString(), CStr(Math.Round(DNo * _millimeterFactor, m_ToFixed)))
                    AddPropertyValueDictionary(AppConst.PropertyEnum.管内径.ToString(), CStr(Math.Round(DNi * _millimeterFactor, m_ToFixed)))
                Else
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.管壁厚.ToString(), AppConst.SpecialString.默认值)
                End If

                mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
            Case "管道附件", "软管附件"
                ' res tells rectangular from round: a 400 by 200 size gives an area of 200 * 400 =
                ' 80000, while a round 200 gives 100 * 100 * π ≈ 31415.93.
                If res Then
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString(), 大小Width)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString(), 大小Height)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面积.ToString(), CStr(管径大 * 管径小))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString(), "矩形")
                Else
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面积.ToString(), CStr(管径小 / 2 * (管径小 / 2) * Math.PI))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString(), "圆形")
                End If

            Case "风管系统.ductCurves"
                ' The pressure level text from the parameters is parsed into the
                ' AirDuctPressureLevel enum by name.
                Dim 管道压力 As AirDuctPressureLevel = System.Enum.Parse(GetType(AirDuctPressureLevel), GetParTypeValue(elem, parType, AppConst.PropertyEnum.管道压力.ToString(), "", False))
                Dim MaterialType As String = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管材.ToString(), "", False)
                Dim 金属风管壁厚 As String = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管壁厚.ToString(), "", False)

                If res Then '矩形'
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString(), 大小Width)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString(), 大小Height)
                    ' For a rectangular duct the perimeter is twice the sum of the sides; 400 by
                    ' 200 gives (200 + 400) * 2 = 1200.
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), CStr((管径大 + 管径小) * 2))
                    If cptTypeName = "风管系统.ductCurves" Then
                        ' When no thickness is set, it is looked up by material, pressure and
                        ' rectangular section, using the larger side; 400 by 600 passes 600, 400
                        ' by 200 passes 400.
                        If String.IsNullOrEmpty(金属风管壁厚) Then 金属风管壁厚 = CType(mProjectDocment3D, RaldaZa.AzCommon3D.AzData.ProjectDocument).CalculateParameter.AirDuctThickness.GetThickness(MaterialType, 管道压力, AirDuctCrossSectionType.矩形, CDbl(IIf(管径大 > 管径小, 大小Height, 大小Width)))
                        mPropertyValueDictionary.Add(AppConst.PropertyEnum.管壁厚.ToString(), GetParTypeValue(elem, parType, AppConst.PropertyEnum.管壁厚.ToString(), 金属风管壁厚, False))
                    End If
                Else
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
                    ' For a round duct the perimeter is the diameter times π; 200 gives about
                    ' 628.32 after rounding.
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), CStr(Math.Round(管径小 * Math.PI, m_ToFixed)))
                    If cptTypeName = "风管系统.ductCurves" Then mPropertyValueDictionary.Add(AppConst.PropertyEnum.管壁厚.ToString(), GetParTypeValue(elem, parType, AppConst.PropertyEnum.管壁厚.ToString(), 金属风管壁厚, False))
                End If

                ' The section shape is taken from the element itself here, not from res, so it can
                ' also report an oval section.
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString(), PipeElemCommonClass.DuctIsRectangularOrCircularOrOval(elem, mDoc))

                Dim serial_number = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.序号.ToString())
                ' Unlike the pipe branch, a serial number equal to the default string is treated
                ' as missing here and looked up again.
                If String.IsNullOrEmpty(serial_number) OrElse serial_number = AppConst.SpecialString.默认值 Then
                    serial_number = GetElemParameterValueString(elem, CType(-1150431, BuiltInParameter))
                    If Not String.IsNullOrEmpty(serial_number) Then serial_number = CommonClass.ToExtractNumber(serial_number, AppConst.SpecialString.毫米)
                End If

                If String.IsNullOrEmpty(serial_number) Then
                    Dim param = parType.ParamPropertyList.FirstOrDefault(Function(x) x.Name = AppConst.PropertyEnum.序号.ToString())
                    If param IsNot Nothing Then serial_number = param.DefaultValue
                End If

                If String.IsNullOrEmpty(serial_number) Then serial_number = AppConst.SpecialString.默认值
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.序号.ToString(), serial_number)

            Case "圆管", "软风道", AppConst.PropertyEnum.圆风管.ToString, AppConst.PropertyEnum.软风管.ToString
                If res Then
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString(), 大小Width)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString(), 大小Height)
                    ' These round and rectangular values are rounded to m_ToFixed decimals, with
                    ' the same formulas as the duct branch above.
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), CStr(Math.Round((管径大 + 管径小) * 2, m_ToFixed)))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面积.ToString(), CStr(Math.Round(管径大 * 管径小, m_ToFixed)))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString(), "矩形")
                Else
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), CStr(Math.Round(管径小 * Math.PI, m_ToFixed)))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面积.ToString(), CStr(Math.Round(管径小 / 2 * (管径小 / 2) * Math.PI, m_ToFixed)))
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString(), "圆形")

                End If
                ' Only the two names from the property enum get a measured length, set to the
                ' larger side string of a rectangular size or to the width text otherwise.
                If cptTypeName = AppConst.PropertyEnum.圆风管.ToString _
                 OrElse cptTypeName = AppConst.PropertyEnum.软风管.ToString Then
                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.测量长度.ToString(), IIf(管径大 > 管径小, 大小Height, 大小Width))
                End If

            Case "线管组合", "线槽组合"
                ' Only cable tray fittings are handled inside this branch; other categories in
                ' these classifications add nothing.
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_CableTrayFitting
                        Dim c As ComponentTypeEnunm = PipeElemCommonClass.IsComponentType(elem)

                        Dim cn As String = ""

                        If Not c = 0 Then cn = System.Enum.GetName(GetType(ComponentTypeEnunm), c)

                        mPropertyValueDictionary.Add(AppConst.PropertyEnum.构件类型名.ToString,
                                                     $"P_Conduit_Unit.CreateUnit({cn},A1,L1,A2)")
                        Dim MaterialType As String = ""
                        Dim listBuiltInCategory As New List(Of Integer) From {-2008044}
                        Dim connectors = PipeElemCommonClass.ConnectorElements(elem, listBuiltInCategory)
                        If connectors.Count > 0 Then
                            ' Connected elements are sorted by id so the material always comes
                            ' from the one with the lowest id, independent of connector order.
                            Dim elems = From x As Element In connectors
                                        Order By x.Id.IntegerValue
                                        Select x

                            MaterialType = GetPipeMaterials(elems(0))
                        End If

                        ' The parType material is used only when no connected element gave one.
                        If String.IsNullOrEmpty(MaterialType) Then MaterialType = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管材.ToString(), "", False)

                        mPropertyValueDictionary.Add(AppConst.PropertyEnum.管材.ToString(), MaterialType)
                End Select

            Case AppConst.PropertyEnum.桥架系统.ToString
                ' A component type of 0 leaves the type name empty instead of looking up an enum
                ' name.
                Dim i As ComponentTypeEnunm = PipeElemCommonClass.IsComponentType(elem)
                Dim cpt As String = String.Empty
                If Not i = 0 Then
                    cpt = System.Enum.GetName(GetType(ComponentTypeEnunm), i)
                End If

                mPropertyValueDictionary.Add(AppConst.PropertyEnum.构件类型名.ToString, cpt)

                Dim MaterialType As String = ""

                Dim listBuiltInCategory As New List(Of Integer) From {-2008044}
                Dim connectors = PipeElemCommonClass.ConnectorElements(elem, listBuiltInCategory)
                ' Same rule as the fittings branch: the material of the connected element with the
                ' lowest id wins, falling back to parType.
                If connectors.Count > 0 Then
                    Dim elems = From x As Element In connectors
                                Order By x.Id.IntegerValue
                                Select x

                    MaterialType = GetPipeMaterials(elems(0))
                End If

                If String.IsNullOrEmpty(MaterialType) Then
                    MaterialType = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管材.ToString(), "", False)
                End If

                mPropertyValueDictionary.Add(AppConst.PropertyEnum.管材.ToString(), MaterialType)

            Case "线管系统", "线槽系统"
                Dim i As ComponentTypeEnunm = PipeElemCommonClass.IsComponentType(elem)
                Dim cpt As String = String.Empty
                If Not i = 0 Then
                    cpt = System.Enum.GetName(GetType(ComponentTypeEnunm), i)
                End If

                mPropertyValueDictionary.Add(AppConst.PropertyEnum.构件类型名.ToString, cpt)

                '获取连接件'
                Dim MaterialType As String = ""
                Dim listBuiltInCategory As New List(Of Integer) From {-2008000}
                ' Connectors are filtered by the single category id in the list; the first one in
                ' the returned order supplies the section shape.
                Dim connectors = PipeElemCommonClass.ConnectorWhereList(elem, listBuiltInCategory)

                If connectors.Count > 0 Then
                    Dim connector As Connector = connectors(0)
                    Dim strProfileType = String.Empty
                    ' A connector shape other than rectangular, round or oval stores an empty
                    ' section shape.
                    Select Case connector.Shape
                        Case ConnectorProfileType.Rectangular
                            strProfileType = AppConst.SpecialString.Rectangular
                        Case ConnectorProfileType.Round
                            strProfileType = AppConst.SpecialString.Round
                        Case ConnectorProfileType.Oval
                            strProfileType = AppConst.SpecialString.Oval
                    End Select

                    mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString, strProfileType)
                End If

                ' This parType value survives only when there are no connectors; otherwise it is
                ' replaced below by the material of the lowest-id owner, even if that is empty.
                If String.IsNullOrEmpty(MaterialType) Then MaterialType = GetParTypeValue(elem, parType, AppConst.PropertyEnum.管材.ToString(), "", False)

                If connectors.Count > 0 Then
                    Dim elems = From x As Connector In connectors
                                Order By x.Owner.Id.IntegerValue
                                Select x.Owner

                    MaterialType = mPropertyOperate.GetPropertyValue(elems(0), AppConst.PropertyEnum.管材.ToString())
                End If
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.管材.ToString(), MaterialType)

            Case "电缆桥架", "风管弯头", "风管三通", "风管过渡件", "风管四通" '电缆桥架'
                Dim radius = 0
                Dim newFamilyInst As FamilyInstance = TryCast(elem, FamilyInstance)
                ' Section data comes from the family instance's own connectors rather than from
                ' the parsed size string.
                Dim connIter As ConnectorSetIterator = newFamilyInst.MEPModel.ConnectorManager.Connectors.ForwardIterator
                While connIter.MoveNext()
                    Dim conn As Connector = TryCast(connIter.Current, Connector)
                    Dim Shape = conn.Shape.ToString
                    Select Case Shape
                        Case ConnectorProfileType.Rectangular.ToString
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString, AppConst.SpecialString.Rectangular)
                            ' Connector dimensions are scaled by _millimeterFactor and truncated
                            ' to integers with CInt.
                            Dim Width = CInt(conn.Width * _millimeterFactor)
                            Dim Height = CInt(conn.Height * _millimeterFactor)
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString, Width)
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString, Height)
                            Dim PipePy = (Width + Height) * 2
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString, PipePy)
                        Case ConnectorProfileType.Round.ToString
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.断面形状.ToString, AppConst.SpecialString.Round)
                            Dim Radius1 = conn.Radius
                            ' The diameter is twice the connector radius; a diameter of 100 gives
                            ' a perimeter of 100 * 3.14 = 314.
                            radius = CInt(Radius1 * _millimeterFactor * 2)
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString, radius)
                            Dim PipePy = radius * 3.14
                            mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString, PipePy)
                    End Select

                    ' An enum's ToString is never empty, so the loop always stops after the first
                    ' connector, whatever its shape; an oval or other shape adds no keys.
                    If Shape <> "" Then
                        Exit While
                    End If
                End While

            Case "风道末端"
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString(), 大小Width)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString(), 大小Height)
                ' For air terminals the perimeter stored is the plain sum of the two sides, not
                ' twice it; 400 by 200 gives 600.
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), 管径大 + 管径小)

            Case "风道末端附件"
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), 大小Width)
            Case "风道末端内置附件"
                ' The variable names are crossed, but each value is written back under the same
                ' key it was read from; the perimeter is their sum.
                Dim 高度 As Integer = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.宽度.ToString())
                Dim 宽度 As Integer = mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.高度.ToString())
                Dim 投影周长 As Integer = 高度 + 宽度
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.宽度.ToString(), 高度)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.高度.ToString(), 宽度)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.投影周长.ToString(), 投影周长)
            Case "储虹灌头"
                Dim 长 As Double = 0
                Dim 宽 As Double = 0
                Dim 高 As Double = 0
                ' Each dimension is divided by 1000, and an empty property counts as 0 instead of
                ' failing the conversion.
                If mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.宽度.ToString()) = "" Then
                    长 = 0
                Else
                    长 = CDbl(mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.宽度.ToString())) / 1000
                End If
                If mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.高度.ToString()) = "" Then
                    宽 = 0
                Else
                    宽 = CDbl(mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.高度.ToString())) / 1000
                End If
                If mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.厚度.ToString()) = "" Then
                    高 = 0
                Else
                    高 = CDbl(mPropertyOperate.GetPropertyValue(elem, AppConst.PropertyEnum.厚度.ToString())) / 1000
                End If
                ' Surface area of a box: with 0.5, 0.4 and 0.2 it is (0.5 * 0.2 + 0.5 * 0.4 + 0.2
                ' * 0.4) * 2 = 0.76.
                Dim 表面积 = (长 * 高 + 长 * 宽 + 高 * 宽) * 2
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.表面积.ToString(), 表面积)
            Case AppConst.PropertyEnum.管件.ToString
                Dim cpt As String = GetParameterAsValueString(elem, AppConst.PropertyEnum.Revit参数_连接件分类.ToString)
                ' Val keeps only the leading number of the text, so "3 xx" becomes 3 and text
                ' without a leading number becomes 0.
                cpt = Val(cpt)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.Revit参数_连接件分类.ToString, cpt)
            Case AppConst.PropertyEnum.管道管件.ToString
                ' The nominal diameter comes from the element's connectors through GetConnectorDN
                ' and is stored as the size.
                Dim DN As Integer = GetConnectorDN(elem)
                mPropertyValueDictionary.Add(AppConst.PropertyEnum.尺寸.ToString(), DN)
            Case "风管管件" '风管管件
                Dim radius = 0
                Dim newFamilyInst As FamilyInstance = TryCast(elem, FamilyInstance)
                Dim connIter As ConnectorSetIterator = newFamilyInst.MEPModel.ConnectorManager.Connectors.ForwardIterator
                While connIter.MoveNext()
                    If connIter Is Nothing Then
                        Exit While
                    End If
                    Dim conn As Connector = TryCast(connIter.Current, Connector)
                    Dim connRadius = conn.Radius
                    ' The indexer overwrites the size on each pass, so the diameter of the last
                    ' connector iterated is what remains.
                    radius = CInt(connRadius * _millimeterFactor * 2)
                    mPropertyValueDictionary(AppConst.PropertyEnum.尺寸.ToString) = radius
                End While
            Case "喷头"
                Dim radius = 0
                Dim newFamilyInst As FamilyInstance = TryCast(elem, FamilyInstance)
                Dim connIter As ConnectorSetIterator = newFamilyInst.MEPModel.ConnectorManager.Connectors.ForwardIterator
                ' Unlike duct fittings, this loop stops at the first connector with a non-zero
                ' diameter; if all are zero the stored size is 0.
                While connIter.MoveNext()
                    Dim conn As Connector = TryCast(connIter.Current, Connector)
                    Dim connRadius = conn.Radius
                    radius = CInt(connRadius * _millimeterFactor * 2)
                    mPropertyValueDictionary(AppConst.PropertyEnum.尺寸.ToString) = radius
                    If radius <> 0 Then
                        Exit While
                    End If
                End While
        End Select
    End Sub
#End Region

End Class
