' Computes top and bottom heights of building components in millimetres from two sources: Revit
' elements, and drawing records held by a CadCore object. On the Revit side, GetBotLevel reads an
' element's level and offset parameters according to its kind, or else takes the lowest vertex of
' its geometry. GetTopHeight and GetBotHeight then make such values relative to the element's
' floor level, and ChangeType snaps and rounds them. On the drawing side, each record is read by
' fno and fid, its stored height strings and a property flag are looked up, and a flag of 1 swaps
' in values read from the drawing; text that is not numeric falls back to the floor height or to
' zero. Most Get…UDHeight routines compute one end this way and get the other by adding or
' subtracting a size that GraphySizeClass looks up from the record's type.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitGeometryLib.GeometryGraphy
Imports CadLib
Imports SqlDbOperating
Imports SqlDbOperating.DBOperationClass
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.ComponentMath

Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class UpDownHeightClass
#Region "提取平面构件的高度"
    ''' <summary>
    ''' Makes the element's absolute top height relative to its floor level. GetTopLevel's result is
    ''' treated as millimetres, so the level elevation, which Revit holds in feet, is first scaled
    ''' by 304.8. With no floor level found, the absolute value is returned as is, without
    ''' ChangeType. Example: a top of 6096 mm on a level at 10 ft gives 6096 - 3048 = 3048.
    ''' </summary>
    Public Shared Function GetTopHeight(ByVal doc As Document, ByVal elem As Element) As Double
        Dim floorLevel As Level = GetElemFloorLevel(doc, elem)
        Dim topLevel As Double = UpDownHeightClass.GetTopLevel(doc, elem)
        If floorLevel Is Nothing Then
            Return topLevel
        Else
            Return ChangeType(topLevel - floorLevel.Elevation * 304.8)
        End If
    End Function

    ''' <summary>
    ''' Same as GetTopHeight but for the bottom, using GetBotLevel. Example: a bottom of 3352.8 mm
    ''' on a level at 10 ft gives 304.8.
    ''' </summary>
    Public Shared Function GetBotHeight(ByVal doc As Document, ByVal elem As Element) As Double
        Dim floorLevel As Level = GetElemFloorLevel(doc, elem)
        Dim botLevel As Double = UpDownHeightClass.GetBotLevel(doc, elem)
        If floorLevel Is Nothing Then
            Return botLevel
        Else
            Return ChangeType(botLevel - floorLevel.Elevation * 304.8)
        End If
    End Function
#End Region

#Region "获取自扶壁对象"
    ''' <summary>
    ''' 获取自扶壁对象顶底标高
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBotLevel(ByVal doc As Document, ByVal elem As Element) As Double
        ' The first variable must hold a parameter whose value is a level's element id, and the
        ' second an offset in feet. The branches below fill one or both, and the code after the
        ' Try combines them as (level elevation + offset) × 304.8.
        Dim inst_para_bot_paramId As Parameter = Nothing
        Dim inst_para_bot_param As Parameter = Nothing

        ' Any exception inside the kind lookup is swallowed. A failure part-way keeps whatever
        ' parameters were already read, and the method goes on to the level or geometry step.
        Try
            If TypeOf elem Is FamilyInstance Then
                ' Family instances are told apart by category. A category not listed here leaves
                ' both parameters Nothing, which sends the element to the geometry fallback below.
                Select Case elem.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_StructuralColumns, _
                        BuiltInCategory.OST_Columns
                        inst_para_bot_paramId = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
                        inst_para_bot_param = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
                    Case BuiltInCategory.OST_StructuralFoundation
                        ' Foundations are read through the parameter named 底部高程 rather than
                        ' through a built-in parameter.
                        inst_para_bot_param = GetElemParameter(elem, "底部高程")
                    Case BuiltInCategory.OST_StructuralFraming
                        Dim geomLine As Curve = GetLocationCurve(elem)
                        ' Framing takes the lowest Z of its geometry, or the lower end of its
                        ' location curve when no geometry vertex is found.
                        Dim beamMinZ As Double = Math.Min(geomLine.GetEndPoint(0).Z, geomLine.GetEndPoint(1).Z)
                        Dim beamMaxZ As Double = beamMinZ
                        ' The geometry scan replaces both values whenever it finds any vertex, so
                        ' beamMaxZ's starting value only matters when no vertex exists. The lowest
                        ' Z, in feet, is converted to millimetres and snapped.
                        GetMaxMinZValue(doc, doc.Application, elem, beamMaxZ, beamMinZ)
                        Return ChangeType(beamMinZ * 304.8)
                    Case BuiltInCategory.OST_Doors, _
                        BuiltInCategory.OST_Windows
                        ' Doors and windows use the host level plus the sill height; for example,
                        ' a level at 0 ft with a 3 ft sill gives 914.4 mm.
                        inst_para_bot_paramId = elem.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                        inst_para_bot_param = elem.Parameter(BuiltInParameter.INSTANCE_SILL_HEIGHT_PARAM)
                    Case BuiltInCategory.OST_GenericModel
                        ' Takes the first face returned for the instance and the Z of its point at
                        ' face parameters (0.5, 0.5). If the lookup throws or returns no face, the
                        ' Catch absorbs it, both parameters stay Nothing, and the geometry scan
                        ' below supplies the value.
                        Dim bottomFace As Face = GetBottomFaceFromInstance(doc, doc.Application, elem)(0)
                        Return ChangeType(bottomFace.Evaluate(New UV(0.5, 0.5)).Z * 304.8)
                End Select
            ElseIf TypeOf elem Is Wall Then
                inst_para_bot_paramId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                inst_para_bot_param = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
            ElseIf TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof Then
                ' Floors, ceilings and footprint roofs are handled entirely by GetFloorBotLevel,
                ' and its value is returned here without further conversion.
                Return GetFloorBotLevel(doc, elem)
            ElseIf TypeOf elem Is Railing Then
                inst_para_bot_paramId = elem.Parameter(BuiltInParameter.STAIRS_RAILING_BASE_LEVEL_PARAM)
                inst_para_bot_param = elem.Parameter(BuiltInParameter.STAIRS_RAILING_HEIGHT_OFFSET)
            ElseIf TypeOf elem Is Group Then
                inst_para_bot_paramId = elem.Parameter(BuiltInParameter.GROUP_LEVEL)
                inst_para_bot_param = elem.Parameter(BuiltInParameter.GROUP_OFFSET_FROM_LEVEL)
            ElseIf TypeOf elem Is WallSweep Then
                inst_para_bot_paramId = elem.Parameter(BuiltInParameter.WALL_SWEEP_LEVEL_PARAM)
                inst_para_bot_param = elem.Parameter(BuiltInParameter.WALL_SWEEP_OFFSET_PARAM)
            Else
                ' Elements of none of the types above are checked for wall foundations first, then
                ' for ramps and stairs by category. Anything else keeps both parameters Nothing.
                If IsWallFoundation(elem) Then
                    inst_para_bot_param = GetElemParameter(elem, "底部高程")
                Else
                    Select Case elem.Category.Id.IntegerValue
                        Case BuiltInCategory.OST_Ramps, _
                             BuiltInCategory.OST_Stairs  ''楼梯踏步设置底标高
                            inst_para_bot_paramId = elem.Parameter(BuiltInParameter.STAIRS_BASE_LEVEL_PARAM)
                            inst_para_bot_param = elem.Parameter(BuiltInParameter.STAIRS_BASE_OFFSET)
                    End Select
                End If

            End If
        Catch ex As Exception
        End Try
        Dim botHostLevel As Double = 0.0
        ' The level parameter counts only if its element id resolves to an element in the
        ' document; that element's elevation is in feet.
        If Not inst_para_bot_paramId Is Nothing AndAlso Not doc.GetElement(inst_para_bot_paramId.AsElementId()) Is Nothing Then
            botHostLevel = TryCast(doc.GetElement(inst_para_bot_paramId.AsElementId()), Autodesk.Revit.DB.Level).Elevation
        Else  ''族底部参照标高为空时,采用模型包围盒计算构件底标高(处理表面填充线构件)
            ' This is the path for elements with no usable level. Both values start at 0, so an
            ' element with no solids or instance geometry yields 0. Otherwise the lowest vertex is
            ' returned in millimetres, without ChangeType.
            Dim minZ As Double = 0.0
            Dim maxZ As Double = 0.0
            GetMaxMinZValue(doc, doc.Application, elem, maxZ, minZ)
            maxZ *= 304.8
            minZ *= 304.8
            Return minZ
        End If

        ' A missing offset parameter counts as 0, so the result is then the level elevation alone.
        Dim botOffset As Double = 0.0
        If Not inst_para_bot_param Is Nothing Then
            botOffset = inst_para_bot_param.AsDouble()
        End If

        ' Example: a base level at 10 ft with a 1 ft offset gives (10 + 1) × 304.8 = 3352.8 mm.
        Dim botLevel As Double = ChangeType((botHostLevel + botOffset) * 304.8)

        Return botLevel
    End Function

    ''' <summary>
    ''' 获取非标准族顶底高程
    ''' </summary>
    ''' <param name="doc">Document对象</param>
    ''' <param name="elm">族实例对象</param>
    ''' <param name="maxZ">返回族实例模型包围盒顶部标高</param>
    ''' <param name="minZ">返回族实例模型包围盒底部标高</param>
    ''' <remarks></remarks>
    Private Shared Sub GetMaxMinZValue(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element, ByRef maxZ As Double, ByRef minZ As Double)

        ' The application's geometry options are used when an application is given; otherwise
        ' default Options are created.
        Dim op As Options = Nothing
        If app Is Nothing Then
            op = New Options
        Else
            op = app.Create.NewGeometryOptions
        End If
        op.ComputeReferences = True
        Dim geomElem As GeometryElement = elm.Geometry(op)

        ' Every vertex from every top-level geometry object is gathered first, and the list is
        ' then scanned once for its extremes.
        Dim lstVertex As New List(Of XYZ)
        If Not geomElem Is Nothing AndAlso geomElem.Count() > 0 Then
            For Each geomObj As GeometryObject In geomElem
                GetGeometryObjectVertex(geomObj, lstVertex)
            Next
        End If

        ' With no vertices, maxZ and minZ keep the caller's values, which GetBotLevel starts at 0
        ' (for framing, at the lower end of its location curve).
        If lstVertex.Count > 0 Then
            ' Both extremes start from the first vertex, so the caller's initial values are
            ' overwritten rather than compared against.
            maxZ = lstVertex(0).Z
            minZ = lstVertex(0).Z
            For Each vertex As XYZ In lstVertex
                If minZ > vertex.Z Then minZ = vertex.Z
                If maxZ < vertex.Z Then maxZ = vertex.Z
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取几何对象顶点(计算几何外包围盒 Z 向最大值、最小值)
    ''' </summary>
    ''' <param name="geometryObj">几何对象 (Face/Edge/Solid/GeometryInstance...)</param>
    ''' <param name="listVertex">几何对象顶点集合</param>
    ''' <remarks></remarks>
    Private Shared Sub GetGeometryObjectVertex(ByVal geometryObj As GeometryObject, ByRef listVertex As List(Of XYZ))

        ' Adds sample points for each curve on every edge loop of every face of a solid, and
        ' recurses into geometry instances. A Nothing object, and any other geometry object such
        ' as a free curve, mesh or point, adds nothing.
        If geometryObj Is Nothing Then Return

        If TypeOf geometryObj Is Solid Then
            Dim geomSolid As Solid = geometryObj

            If geomSolid.Faces.Size > 0 Then
                For Each geomFace As Face In geomSolid.Faces
                    ' Edges shared by adjacent faces are visited once per face, so points repeat.
                    ' The repeats do not change the minimum or the maximum.
                    Dim lstCurveLoop As List(Of CurveLoop) = geomFace.GetEdgesAsCurveLoops()
                    For Each curveLoop As CurveLoop In lstCurveLoop
                        For Each curve As Curve In curveLoop
                            ' Lines contribute their two ends. Arcs also add the point at
                            ' normalized parameter 0.5 between their ends. Any other curve type,
                            ' such as an ellipse or a spline, contributes no point.
                            If TypeOf curve Is Line Then
                                listVertex.Add(curve.GetEndPoint(0))
                                listVertex.Add(curve.GetEndPoint(1))
                            ElseIf TypeOf curve Is Arc Then
                                listVertex.Add(curve.GetEndPoint(0))
                                listVertex.Add(curve.Evaluate(0.5, True))
                                listVertex.Add(curve.GetEndPoint(1))
                            End If
                        Next
                    Next
                Next
            End If

        ElseIf TypeOf geometryObj Is GeometryInstance Then

            Dim geomInst As GeometryInstance = geometryObj
            ' GetInstanceGeometry returns the symbol geometry transformed into model coordinates,
            ' so nested family geometry yields Z values comparable with the host's.
            Dim geomElem As GeometryElement = geomInst.GetInstanceGeometry

            For Each geomObj As GeometryObject In geomElem
                GetGeometryObjectVertex(geomObj, listVertex)
            Next
        End If
    End Sub

#End Region
    '改变数据类型
    Public Shared Function ChangeType(ByVal d As Double) As Double
        ' Values within 0.00001 of an integer are snapped to that integer, then rounded to two
        ' decimals. The test works on the string form of the fractional part, and fractions whose
        ' string has five characters or fewer, such as 0.5 or 0.25, skip the snap. Int floors, so
        ' the fraction lies in [0, 1) even for negative d. Example: 2999.9999999 has fraction
        ' 0.9999999, above 0.99999, so it becomes 3000. By contrast, 1234.567 is not snapped and
        ' rounds to 1234.57.
        If Len(CStr(d - Int(d))) > 5 Then
            If CDbl(CStr(d - Int(d))) > 0.99999 Then
                d = Int(d) + 1
            ElseIf CDbl(CStr(d - Int(d))) < 0.00001 Then
                d = Int(d)
            End If
        End If
        d = Math.Round(d, 2)
        Return d
    End Function
    '提取圆形烟道,风道的上下高
    Public Shared Sub GetYXUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' The top comes from LayParamClass.GetCPTUpHeight. The bottom is the top minus the size
        ' that GraphySizeClass.GetYXHeight gives for the record's type, e.g. 3000 - 400 = 2600.
        upHeight = LayParamClass.GetCPTUpHeight(CadObj, fno, fid, floorHeight)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim yxH As Integer = GraphySizeClass.GetYXHeight(rec.type)
        dowHeight = upHeight - yxH
    End Sub
    '提取钢筋砼柱定位点底部高
    ''' <summary>
    ''' 提取钢筋砼柱定位点底部高
    ''' </summary>
    ''' <param name="CadObj">cad对象</param>
    ''' <param name="fno">坐标层号</param>
    ''' <param name="fid">坐标层实现</param>
    ''' <param name="upHeight">返回顶标高</param>
    ''' <param name="dowHeight">返回底标高</param>
    ''' <remarks></remarks>
    Public Shared Sub GetGirderUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                        ByVal curPt As PointDouble, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Uses this class's point-aware GetCptUpHeight, so a top stored with points is evaluated
        ' at curPt. The bottom is that top minus the girder height for the record's type.
        upHeight = GetCptUpHeight(CadObj, fno, fid, curPt, floorHeight)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim girderHeight As Integer = GraphySizeClass.GetGirderHeightBytype(rec.type)
        dowHeight = upHeight - girderHeight
    End Sub
    ''' <summary>
    ''' 提取钢筋砼柱定位点底部高
    ''' </summary>
    ''' <param name="CadObj">cad对象</param>
    ''' <param name="fno">坐标层号</param>
    ''' <param name="fid">坐标层实现</param>
    ''' <param name="upHeight">返回顶标高</param>
    ''' <param name="dowHeight">返回底标高</param>
    ''' <remarks></remarks>

    Public Shared Sub GetGirderUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                     ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Same as the point overload, except that the top comes from LayParamClass.GetCPTUpHeight
        ' with no point.
        upHeight = LayParamClass.GetCPTUpHeight(CadObj, fno, fid, floorHeight)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim girderHeight As Integer = GraphySizeClass.GetGirderHeightBytype(rec.type)
        dowHeight = upHeight - girderHeight
    End Sub
    ''' <summary>
    ''' Differs from the first overload only in parameter order, with the point before floorHeight;
    ''' both compute the same result.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByVal floorHeight As Integer, _
                                     ByRef upHeight As Integer, ByRef dowHeight As Integer)
        upHeight = GetCptUpHeight(CadObj, fno, fid, pt, floorHeight)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim girderHeight As Integer = GraphySizeClass.GetGirderHeightBytype(rec.type)
        dowHeight = upHeight - girderHeight
    End Sub
    '提取圆形造型的上下高
    Public Shared Sub GetBoardUDheight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal pt As PointDouble, ByVal floorheight As Integer, _
                                       ByRef upheight As Integer, ByRef downHeight As Integer)
        Dim rec As New GraphyRec
        Dim grec As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        Dim tipboardId As Integer = 0
        Dim status As Integer = rec.status
        Dim lay_cpt_itemId As Integer = 0
        Dim type_lay_cpt_id As Integer = 0
        Dim cpt_property As Integer = 0

        ' If the record's ids can't be resolved, both outputs keep the caller's values. A nonzero
        ' tipboard id takes the top from GetCPTBoardUpHeight at pt, whose Double result is rounded
        ' to Integer on assignment. Otherwise the averaged top from the no-point GetCptUpHeight is
        ' used.
        If (Not Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, tipboardId, cpt_property)) Then Exit Sub
        If tipboardId <> 0 Then
            upheight = GetCPTBoardUpHeight(CadObj, fno, fid, pt, floorheight) '从tipboard处概括顶底高
        Else
            upheight = GetCptUpHeight(CadObj, fno, fid, floorheight)
        End If
        ' The bottom is the top minus the ply that GraphySizeClass.GetPly gives for the record's
        ' type.
        Dim hei As Integer = GraphySizeClass.GetPly(rec.type)
        downHeight = upheight - hei
    End Sub
    Public Shared Sub GetJCLUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim jclHeight As Integer = GraphySizeClass.GetJCLHeightBytype(rec.type)
        dowHeight = upHeight - jclHeight
    End Sub
    ''' <summary>
    ''' 获取构件定位点是否为满布
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="IsPoper"></param>
    ''' <param name="upHeight1"></param>
    ''' <param name="upheight2"></param>
    ''' <param name="downHeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPorperParam(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                          ByRef IsPoper As Integer, ByRef upHeight1 As String, ByRef upheight2 As String, ByRef downHeight As String) As Boolean
        ' Resolves the record's status to an item id, then reads that item's height strings and
        ' flag. The two New PointDouble arguments receive points that are discarded. Returns False
        ' if either lookup fails, and the outputs may then be untouched.
        Dim grec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, grec)
        Dim lay_cpt_itemId As Integer = 0
        Dim type_lay_cpt_id As Integer = 0
        Dim cpt_property As Integer = 0
        Dim status As Integer = grec.status
        Dim tipboardId As Integer = 0
        If (Not Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, tipboardId, cpt_property)) Then Return False
        If (Not GetLay_cpt_property(lay_cpt_itemId, New PointDouble, upHeight1, New PointDouble, upheight2, downHeight, Nothing, IsPoper)) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' 获取雨水管(箍)定位点
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetPoleUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, _
                                      ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' With IsPoper = 1, the top and bottom strings are replaced by the drawing values. After
        ' that, a non-numeric top becomes floorHeight and a non-numeric bottom becomes 0, before
        ' both strings are converted to Integer. If the lookup fails, the outputs keep the
        ' caller's values.
        Dim IsPoper As Integer = 0
        Dim upHeight1 As String = ""
        Dim upheight2 As String = ""
        Dim downHeight As String = ""
        If (Not GetPorperParam(CadObj, fno, fid, IsPoper, upHeight1, upheight2, downHeight)) Then Exit Sub
        If IsPoper = 1 Then
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            upHeight1 = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            downHeight = GetInsProperPapram(rec.type, "楼层 底标高(mm)")
        End If

        If Not IsNumeric(upHeight1) Then upHeight1 = floorHeight
        If Not IsNumeric(downHeight) Then downHeight = "0"
        upHeight = upHeight1
        dowHeight = downHeight
    End Sub
    '提取雨水造型中支撑条的长度)
    Public Shared Function GetZCDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' Returns a single bottom value. It is the stored string from GetLay_cpt_property's
        ' seventh slot, or, when cpt_property is 1, the drawing value named 支撑点底标高(mm).
        ' Non-numeric text or a failed lookup gives 0. Numeric text is converted to Integer on
        ' return, so 1250.4 becomes 1250.
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim lay_cpt_itemId As Integer = 0
        Dim downHeight As String = "0"
        Dim cpt_property As Integer = 0
        Dim status As Integer = rec.status
        Dim type_lay_cpt_id As Integer = 0
        Dim type_property As Integer = 0
        Dim item_property As Integer = 0
        If (Not Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, type_property, item_property)) Then Return 0

        If (Not GetLay_cpt_property(lay_cpt_itemId, New PointDouble, Nothing, New PointDouble, Nothing, Nothing, downHeight, cpt_property)) Then Return 0
        If (cpt_property = 1) Then    '取图面值
            downHeight = GetInsProperPapram(rec.type, "支撑点底标高(mm)")
            If IsNumeric(downHeight) Then
                Return downHeight
            Else
                Return 0
            End If
        Else
            If IsNumeric(downHeight) Then
                Return downHeight
            Else
                Return 0
            End If
        End If
    End Function
    '提取钢筋砼柱造型的顶部高
    Public Shared Function GetCptUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                          ByVal pt As PointDouble, ByVal floorheight As Integer) As Integer
        ' Resolves a top height at pt. The pairs p/cpt_upHeight and p1/cpt_downheight fill the
        ' same GetLay_cpt_property slots that GetPorperParam calls upHeight1 and upheight2, so the
        ' interpolation below works between two stored heights at two stored points.
        Dim grec As GraphicsBlock = Nothing
        Dim rec As New GraphyRec
        grec = CadObj.GetObjValue(fno, fid, rec)
        Dim p As New PointDouble
        Dim p1 As New PointDouble
        Dim cpt_upHeight As String = ""
        Dim cpt_downheight As String = ""
        Dim upHeight As String = ""
        Dim cpt_property As Integer = 0
        Dim lay_cpt_itemId As Integer = 0
        Dim status As Integer = rec.status
        Dim type_lay_cpt_id As Integer = 0
        Dim place_type = 0
        Dim type_property As Integer = 0
        Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, place_type, type_property)
        If (Not GetLay_cpt_property(lay_cpt_itemId, p, cpt_upHeight, p1, cpt_downheight, Nothing, Nothing, cpt_property)) Then Return 0   '返回构件属性
        If cpt_property = 1 Then     '取图面值
            upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
        Else
            ' With no stored point, the stored top text is used directly. Otherwise polylines
            ' interpolate using the stored points, while other blocks use their own begin and end
            ' points plus the centre of their bounding rectangle.
            If IsPtDblNothing(p) Then
                upHeight = cpt_upHeight
            Else
                If TypeOf grec Is PolyLineBlock Then
                    upHeight = CalHeight(p, cpt_upHeight, p1, cpt_downheight, pt)
                Else
                    Dim ptCenter As PointDouble = GetOriginPtByMbr(grec.DblMbr)
                    Dim pt1 As New PointDouble
                    Dim pt2 As New PointDouble
                    grec.GetBegEndPoint(pt1, pt2)
                    upHeight = CalHeight(pt1, cpt_upHeight, pt2, cpt_downheight, pt, ptCenter)
                End If
            End If
        End If
        ' The text 取层高 gives floorheight, and numeric text is returned at once. Any other text
        ' tries the drawing value first and then floorheight. The final check turns anything still
        ' non-numeric into 0.
        If upHeight = "取层高" Then
            upHeight = floorheight
        ElseIf IsNumeric(upHeight) Then
            Return upHeight
        ElseIf upHeight = "取柱高" Or (Not IsNumeric(upHeight)) Then
            upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            If Not IsNumeric(upHeight) Then upHeight = floorheight
        End If
        If Not IsNumeric(upHeight) Then Return 0
        Return upHeight
    End Function
    Public Shared Function GetCptUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        Dim cpt_property As Integer = 0
        Dim cpt_upHeight As String = ""
        Dim cpt_downHeight As String = ""
        ' Returns the average of the two strings that LayParamClass.GetPorperParam gives in the
        ' slots after the property flag. When the flag is 1, both become the drawing top value,
        ' and each non-numeric string becomes floorHeight.
        If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_downHeight, Nothing, Nothing)) Then Return 0
        If cpt_property = 1 Then     '取图面值
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            cpt_upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            cpt_downHeight = cpt_upHeight
        End If

        If (Not IsNumeric(cpt_upHeight)) Then cpt_upHeight = floorHeight
        If (Not IsNumeric(cpt_downHeight)) Then cpt_downHeight = floorHeight
        ' Example: 3000 and 2801 average to 2900.5, which the Integer conversion rounds to even,
        ' giving 2900. Two empty strings with floorHeight 2800 give 2800.
        Dim height As Integer = (CInt(cpt_upHeight) + CInt(cpt_downHeight)) / 2
        Return height
    End Function
    '提取带有TIPBOARD的钢筋砼柱造型的顶部高
    Public Shared Function GetCPTBoardUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal Pt As PointDouble, ByVal floorHeight As Integer) As Double
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim tipboardId As Integer = 0
        Dim cpt_property As Integer = 0
        Dim status As Integer = rec.status
        Dim lay_cpt_itemId As Integer = 0
        Dim type_lay_cpt_id As Integer = 0
        Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, tipboardId, cpt_property)
        ' A nonzero tipboard id reads two points and two heights from the database and evaluates
        ' the height at Pt from them. Otherwise this branch repeats the averaging of the no-point
        ' GetCptUpHeight.
        If tipboardId <> 0 Or tipboardId <> 0 Then
            Dim pt1 As New PointDouble  '图面值
            Dim pt2 As New PointDouble   '图面值
            Dim tmpH As Double = 0.0
            Dim tmpH1 As Double = 0.0
            GetLay_cpt_tipboard_param(tipboardId, pt1.X, pt1.Y, pt2.X, pt2.Y, tmpH, tmpH1)  '从数据库中读取参数
            Return GetCPTHeightByTipboard(Pt, pt1, pt2, tmpH, tmpH1)
        Else
            Dim height_property As Integer = 0
            Dim cpt_upHeight As String = ""
            Dim cpt_downheight As String = ""
            If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, height_property, cpt_upHeight, cpt_downheight, Nothing, Nothing)) Then Return 0
            If height_property = 1 Then     '取图面值
                cpt_upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
                cpt_downheight = cpt_upHeight
            End If
            If (Not IsNumeric(cpt_upHeight)) Then cpt_upHeight = floorHeight
            If (Not IsNumeric(cpt_downheight)) Then cpt_downheight = floorHeight
            Dim height As Integer = (CInt(cpt_upHeight) + CInt(cpt_downheight)) / 2
            Return height
        End If

    End Function
    ''' <summary>
    ''' 得到带有tipboard的上标高
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="Pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCPTMTJUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                             ByVal Pt As PointDouble) As Double
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim tipboardId As Integer = 0
        Dim cpt_property As Integer = 0
        Dim status As Integer = rec.status
        Dim lay_cpt_itemId As Integer = 0
        Dim type_lay_cpt_id As Integer = 0
        Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, tipboardId, cpt_property)
        ' Takes the same tipboard path as GetCPTBoardUpHeight. Without a tipboard, the foundation
        ' top from GetJCCPTUpHeight is used instead of floor-height averaging.
        If tipboardId <> 0 Or tipboardId <> 0 Then
            Dim pt1 As New PointDouble  '图面值
            Dim pt2 As New PointDouble   '图面值
            Dim tmpH As Double = 0.0
            Dim tmpH1 As Double = 0.0
            GetLay_cpt_tipboard_param(tipboardId, pt1.X, pt1.Y, pt2.X, pt2.Y, tmpH, tmpH1)  '从数据库中读取参数
            Return GetCPTHeightByTipboard(Pt, pt1, pt2, tmpH, tmpH1)
        Else
            Return GetJCCPTUpHeight(CadObj, fno, fid)
        End If
    End Function
    Public Shared Function GetDKupHeight() As Integer

    End Function
    Public Shared Function GetDKdownHeight() As Integer

    End Function
    '提取排水沟的上下高
    Public Shared Sub GetMCDUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                     ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Built bottom-up: the bottom comes from GetCPTDowHeight, and the top adds the height that
        ' GraphySizeClass.GetMCDHeight gives for the record's type, e.g. 0 + 300 = 300.
        dowHeight = GetCPTDowHeight(CadObj, fno, fid)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim pqgHeight As Integer = GraphySizeClass.GetMCDHeight(rec.type)
        upHeight = dowHeight + pqgHeight
    End Sub
    '提取墙或放坡底标高
    Public Shared Function GetCPTDowHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim cpt_downheight As String = ""
        Dim cpt_property As Integer = 0
        ' Only the bottom output is requested. A flag of 1 swaps in the drawing bottom value, and
        ' non-numeric text gives 0, as does a failed lookup.
        If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, Nothing, Nothing, cpt_downheight, Nothing)) Then Return 0
        If cpt_property = 1 Then     '取图面值
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            cpt_downheight = GetInsProperPapram(rec.type, "楼层 底标高(mm)")
        End If

        If Not IsNumeric(cpt_downheight) Then cpt_downheight = "0"
        Return cpt_downheight
    End Function
    '提取墙的上下高
    Public Shared Sub GetWallUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim rec As New GraphyRec
        ' Top and bottom are computed independently: the top by the no-point GetWallUpHeight, and
        ' the bottom by GetWallDowHeight.
        upHeight = GetWallUpHeight(CadObj, fno, fid, floorheight)
        dowHeight = GetWallDowHeight(CadObj, fno, fid)
    End Sub
    Public Shared Sub GetWallUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal floorheight As Integer, ByVal pt As PointDouble, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ' The point overload lets a wall top that is stored with points be evaluated at pt.
        upHeight = GetWallUpHeight(CadObj, fno, fid, pt, floorheight)
        dowHeight = GetWallDowHeight(CadObj, fno, fid)

    End Sub
    Public Shared Function GetWallUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer) As Integer
        '提取定位点到坐标层取高度属性，如果构件高度属性如果为取图面值，则到对应图层取数，如果不能取得图层上的数，则到语言挂接中取数
        '不为图面取值则需要从语言库中取数
        Dim cpt_property As Integer = 0
        Dim cpt_upHeight As String = ""
        Dim cpt_downheight As String = ""
        ' cpt_downheight receives GetPorperParam's upheight2 output, and the method returns the
        ' average of it and cpt_upHeight. When the flag is 1, 栏板 tops are a size entry plus the
        ' wall bottom: entry 1 when the type id is 85, entry 3 otherwise. 栏杆 tops are entry 0 plus
        ' the wall bottom, and other classes use the drawing top. Both strings are then set equal,
        ' so the average is that top; for example, a 栏杆 with entry 0 = 1050 on a wall bottom of 0
        ' gives 1050.
        If (Not GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_downheight, Nothing)) Then Return 0 '从数据库中读取出构件的顶底标高属性
        If cpt_property = 1 Then
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim className As String = GetClassName(rec.type)
            If (className = "栏板") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1,2个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                Dim id As Integer = GetGraphytype(DBOperationClass.GetPubId(rec.type))
                If id = 85 Then
                    cpt_upHeight = sizeMap(1) + wallbase
                Else
                    cpt_upHeight = sizeMap(3) + wallbase
                End If
                cpt_downheight = cpt_upHeight  '因为栏板底标高和上标高相等
            ElseIf (className = "栏杆") Then  '不考虑天正的栏板
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                cpt_upHeight = sizeMap(0) + wallbase
                cpt_downheight = cpt_upHeight  '因为栏杆底标高和上标高相等
            Else
                cpt_upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")  '取图面值
                cpt_downheight = cpt_upHeight
            End If
            If Not IsNumeric(cpt_upHeight) Then cpt_upHeight = floorHeight
            If Not IsNumeric(cpt_downheight) Then cpt_downheight = floorHeight
            If cpt_downheight = "" Then cpt_downheight = cpt_upHeight
            If (Not IsNumeric(cpt_upHeight) Or Not IsNumeric(cpt_downheight)) Then Return 0   '返回构件属性

            Return (CInt(cpt_upHeight) + CInt(cpt_downheight)) / 2
        Else
            ' Without the flag, only 栏板 and 栏杆 are recomputed. Other classes keep the stored
            ' strings, and any non-numeric one becomes floorHeight. So a stored top of 3000 with
            ' an empty second value and floorHeight 2800 averages to 2900.
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim className As String = GetClassName(rec.type)
            If (className = "栏板") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1,2个参数
                Dim id As Integer = GetGraphytype(DBOperationClass.GetPubId(rec.type))
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                If id = 85 Then
                    cpt_upHeight = sizeMap(1) + wallbase
                Else
                    cpt_upHeight = sizeMap(3) + wallbase
                End If
                cpt_downheight = cpt_upHeight  '因为栏板底标高和上标高相等
            ElseIf (className = "栏杆") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                cpt_upHeight = sizeMap(0) + wallbase
                cpt_downheight = cpt_upHeight  '因为栏杆底标高和上标高相等
            End If
            If (Not IsNumeric(cpt_upHeight)) Then cpt_upHeight = floorHeight
            If Not IsNumeric(cpt_downheight) Then cpt_downheight = floorHeight
            If cpt_downheight = "" Then cpt_downheight = cpt_upHeight
            If (Not IsNumeric(cpt_upHeight) Or Not IsNumeric(cpt_downheight)) Then Return 0   '返回构件属性

            Return (CInt(cpt_upHeight) + CInt(cpt_downheight)) / 2
        End If
    End Function

    Public Shared Function GetWallUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                           ByVal pt As PointDouble, ByVal floorHeight As Integer) As Integer
        ' Returns a single top rather than an average. With the flag at 1, it follows the same
        ' class rules as the no-point overload. Otherwise 栏板 and 栏杆 use size entries plus the wall
        ' bottom, and other classes interpolate at pt as in GetCptUpHeight. Any non-numeric
        ' result, including text such as 取层高, becomes floorHeight.
        Dim grec As GraphicsBlock = Nothing
        Dim rec As New GraphyRec
        grec = CadObj.GetObjValue(fno, fid, rec)
        Dim p As New PointDouble
        Dim p1 As New PointDouble
        Dim cpt_upHeight As String = ""
        Dim cpt_downheight As String = ""
        Dim upHeight As String = ""
        Dim cpt_property As Integer = 0
        Dim lay_cpt_itemId As Integer = 0
        Dim status As Integer = rec.status
        Dim type_lay_cpt_id As Integer = 0
        Dim place_type = 0
        Dim type_property As Integer = 0
        Getlay_cpt_itemIds(status, lay_cpt_itemId, type_lay_cpt_id, place_type, type_property)
        If (Not GetLay_cpt_property(lay_cpt_itemId, p, cpt_upHeight, p1, cpt_downheight, Nothing, Nothing, cpt_property)) Then Return 0   '返回构件属性
        If cpt_property = 1 Then     '取图面值
            Dim className As String = GetClassName(rec.type)
            If (className = "栏板") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1,2个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                Dim id As Integer = GetGraphytype(DBOperationClass.GetPubId(rec.type))
                If id = 85 Then
                    upHeight = sizeMap(1) + wallbase
                Else
                    upHeight = sizeMap(3) + wallbase
                End If

            ElseIf (className = "栏杆") Then  '不考虑天正的栏板
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                upHeight = sizeMap(0) + wallbase

            Else
                upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")  '取图面值
            End If

            If Not IsNumeric(upHeight) Then upHeight = floorHeight
            Return upHeight
        Else
            CadObj.GetRecByfid(fno, fid, rec)
            Dim className As String = GetClassName(rec.type)
            If (className = "栏板") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1,2个参数
                Dim id As Integer = GetGraphytype(DBOperationClass.GetPubId(rec.type))
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                If id = 85 Then
                    upHeight = sizeMap(1) + wallbase
                Else
                    upHeight = sizeMap(3) + wallbase
                End If

            ElseIf (className = "栏杆") Then
                Dim sizeMap() As Integer = Nothing
                GetMapInfoSize(rec.type, sizeMap) '取第1个参数
                Dim wallbase As Integer = GetWallDowHeight(CadObj, fno, fid)  '取墙底标高
                upHeight = sizeMap(0) + wallbase

            Else
                ' With no stored point, the stored top text is used as is.
                If IsPtDblNothing(p) Then
                    upHeight = cpt_upHeight
                Else
                    If TypeOf grec Is PolyLineBlock Then
                        upHeight = CalHeight(p, cpt_upHeight, p1, cpt_downheight, pt)
                    Else

                        ' Non-polyline blocks interpolate between their own begin and end points,
                        ' and pass the centre of their bounding rectangle as an extra reference
                        ' point.
                        Dim ptCenter As PointDouble = GetOriginPtByMbr(grec.DblMbr)

                        Dim pt1 As New PointDouble
                        Dim pt2 As New PointDouble
                        grec.GetBegEndPoint(pt1, pt2)
                        upHeight = CalHeight(pt1, cpt_upHeight, pt2, cpt_downheight, pt, ptCenter)
                    End If
                End If
            End If

            If (Not IsNumeric(upHeight)) Then upHeight = floorHeight

            Return upHeight
        End If

    End Function

    Public Shared Function GetWallDowHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' Wall bottoms use the same lookup as any other component bottom.
        Return GetCPTDowHeight(CadObj, fno, fid)

    End Function
    '提取圈梁,反梁的上下高
    Public Shared Sub GetQFUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                    ByVal floorheight As Integer, ByVal wfno As Integer, ByVal wfid As Integer, _
                                    ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Only two class names are handled; for any other class, both outputs keep the caller's
        ' values. 圈梁 is built top-down from its own top, or failing that from the top of the wall
        ' record wfno/wfid. 反梁 is built bottom-up from its own bottom, or from the wall's bottom.
        ' In both cases the other end differs by GetQFGHeight for the record's type, e.g. a top of
        ' 3000 with 240 gives a bottom of 2760.
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim className As String = GetClassName(rec.type)
        If className = "圈梁" Then
            Dim cpt_property As Integer = 0
            Dim cpt_upHeight As String = ""
            Dim cpt_downheight As String = ""
            If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_downheight, Nothing, Nothing)) Then Exit Sub '从数据库中读取出构件的顶底标高属性
            If cpt_property = 1 Then     '取图面值
                cpt_upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            End If
            If (Not IsNumeric(cpt_upHeight)) Then cpt_upHeight = GetWallUpHeight(CadObj, wfno, wfid, floorheight)  '取墙顶标高
            upHeight = CInt(cpt_upHeight)
            Dim qfgHeight As Integer = GraphySizeClass.GetQFGHeight(rec.type)
            dowHeight = upHeight - qfgHeight
        ElseIf className = "反梁" Then
            ' This early bottom is overwritten below, unless the property lookup fails, in which
            ' case it is what the caller receives.
            dowHeight = GetCPTDowHeight(CadObj, fno, fid)  '取反梁底标高
            Dim cpt_property As Integer = 0
            Dim cpt_upHeight As String = ""
            Dim cpt_upHeight2 As String = ""
            Dim cpt_downheight As String = ""
            If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_upHeight2, cpt_downheight, Nothing)) Then Exit Sub '从数据库中读取出构件的顶底标高属性
            If cpt_property = 1 Then     '取图面值
                cpt_downheight = GetInsProperPapram(rec.type, "楼层 底标高(mm)")

            End If
            If (Not IsNumeric(cpt_downheight)) Then cpt_downheight = GetWallDowHeight(CadObj, wfno, wfid) '取墙底标高
            dowHeight = CInt(cpt_downheight)
            Dim qfgHeight As Integer = GraphySizeClass.GetQFGHeight(rec.type)
            upHeight = dowHeight + qfgHeight
        End If

    End Sub
    '提取窗台,过梁的上下高
    Public Shared Sub GetGCUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, _
                                    ByVal floorheight As Integer, ByVal mfno As Integer, ByVal mfid As Integer, _
                                    ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' Mirrors GetQFUDHeight, with 窗台 built top-down and 过梁 built bottom-up. When the
        ' component's own value is not numeric, it falls back to values that GetMCDUDHeight
        ' computes for the record mfno/mfid. The other end again differs by GetQFGHeight.
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        Dim className As String = GetClassName(rec.type)

        If className = "窗台" Then
            Dim cpt_property As Integer = 0
            Dim cpt_upHeight As String = ""
            Dim cpt_downheight As String = ""
            If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_downheight, Nothing, Nothing)) Then Exit Sub '从数据库中读取出构件的顶底标高属性
            If cpt_property = 1 Then     '取图面值
                cpt_upHeight = GetInsProperPapram(rec.type, "楼层 顶标高(mm)")
            End If
            ' For 窗台, the fallback top is the bottom that GetMCDUDHeight computes for mfno/mfid.
            If (Not IsNumeric(cpt_upHeight)) Then
                cpt_upHeight = "0"
                Dim dowHei As Integer = 0
                Dim upHei As Integer = 0
                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, upHei, dowHei)
                cpt_upHeight = dowHei

            End If
            upHeight = CInt(cpt_upHeight)
            Dim qfgHeight As Integer = GraphySizeClass.GetQFGHeight(rec.type)
            dowHeight = upHeight - qfgHeight
        ElseIf className = "过梁" Then
            ' As in GetQFUDHeight, this first bottom survives only if the property lookup below
            ' fails.
            dowHeight = GetCPTDowHeight(CadObj, fno, fid)  '取过梁底标高
            Dim cpt_property As Integer = 0
            Dim cpt_upHeight As String = ""
            Dim cpt_upHeight2 As String = ""
            Dim cpt_downheight As String = ""
            If (Not LayParamClass.GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_upHeight2, cpt_downheight, Nothing)) Then Exit Sub '从数据库中读取出构件的顶底标高属性
            If cpt_property = 1 Then     '取图面值
                cpt_downheight = GetInsProperPapram(rec.type, "楼层 底标高(mm)")

            End If
            If (Not IsNumeric(cpt_downheight)) Then
                Dim dowHei As Integer = 0
                Dim upHei As Integer = 0
                GetMCDUDHeight(CadObj, mfno, mfid, floorheight, dowHei, upHei)
                cpt_downheight = dowHei

            End If

            dowHeight = CInt(cpt_downheight)
            Dim qfgHeight As Integer = GraphySizeClass.GetQFGHeight(rec.type)
            upHeight = dowHeight + qfgHeight
        End If

    End Sub

    '计算基础承台的顶部标高
    Public Shared Function GetJCCPTUpHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        ' The foundation top is the average of GetPorperParam's upHeight1 and upheight2. With the
        ' flag at 1, both become the drawing value named 基础顶绝对标高(mm). An empty second value copies
        ' the first, and non-numeric results give 0 rather than a floor height.
        Dim cpt_property As Integer = 0
        Dim cpt_upHeight As String = ""
        Dim cpt_downHeight As String = ""
        If (Not GetPorperParam(CadObj, fno, fid, cpt_property, cpt_upHeight, cpt_downHeight, Nothing)) Then Return 0
        If cpt_property = 1 Then     '取图面值
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            cpt_upHeight = GetInsProperPapram(rec.type, "基础顶绝对标高(mm)")
            cpt_downHeight = cpt_upHeight
        End If
        If cpt_downHeight = "" Then cpt_downHeight = cpt_upHeight
        ' The text 取满基顶标高 takes the top from another object. Objects on layer Swalefno(fno, 807)
        ' inside this block's bounding rectangle are searched, and the first one that IsOverGraphy
        ' reports as overlapping supplies its top via GetMTJUDHeight, at the rectangle centre with
        ' floor number 0. If none overlaps, the text stays and the method returns 0.
        If cpt_upHeight = "取满基顶标高" Then
            Dim grec As GraphicsBlock = CadObj.GetObjValue(fno, fid)
            Dim mbrVar As New MBRVar
            GetMbrValue(grec, mbrVar)
            Dim zfno As Integer = Swalefno(fno, 807)
            Dim fidarr() As Integer = Nothing
            CadObj.GetLayerObj(zfno, mbrVar.XMin, mbrVar.YMin, mbrVar.XMax, mbrVar.YMax, fidarr, True)
            If fidarr Is Nothing Then Return 0
            For i As Integer = 0 To fidarr.Length - 1
                Dim grec1 As GraphicsBlock = CadObj.GetObjValue(zfno, fidarr(i))
                If IsOverGraphy(grec, grec1) Then
                    Dim pt As New PointDouble((mbrVar.XMax + mbrVar.XMin) / 2, (mbrVar.YMax + mbrVar.YMin) / 2)
                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    GetMTJUDHeight(CadObj, pt, zfno, fidarr(i), 0, upHeight, downHeight)
                    cpt_upHeight = upHeight
                    cpt_downHeight = cpt_upHeight
                    Exit For
                End If
            Next
        End If


        If Not IsNumeric(cpt_upHeight) Or Not IsNumeric(cpt_downHeight) Then Return 0   '返回构件属性
        Return (CInt(cpt_upHeight) + CInt(cpt_downHeight)) / 2
    End Function
    '提取承台或者满堂基础的高度
    Public Shared Sub GetMTJUDHeight(CadObj As CadCore, ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
                                     ByVal floorNum As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' With no point, the top is GetJCCPTUpHeight. With a point, the tipboard parameters are
        ' read. A first height within 0.001 of zero makes the second height the top; otherwise the
        ' top is evaluated at pt and raised by GetfloorLDMBG(floorNum) × 1000. Either way, the
        ' bottom is the top minus the ply for the record's type, and a failed tipboard lookup
        ' leaves both outputs unchanged.
        If IsPtDblNothing(pt) Then '不是带TAG的基础
            upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim jcply As Integer = GraphySizeClass.GetMTJPly(rec.type)
            dowHeight = upHeight - jcply
        Else
            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            Dim upHeight1 As Double = 0.0
            Dim downheight As Double = 0.0
            If (Not LayParamClass.GetTipBaordParam(CadObj, fno, fid, p1, p2, upHeight1, downheight)) Then Exit Sub
            If Math.Abs(upHeight1 - 0) < 0.001 Then  '不是带有TIPBOARD的基础
                upHeight = downheight
            Else
                upHeight = GetCPTHeightByTipboard(pt, p1, p2, upHeight1, downheight)
                ''柱子找到，需要加上零层联道梁的板厚
                Dim ld As Double = PaperClass.GetfloorLDMBG(floorNum)
                ' Example: an evaluated top of 2000 and a value of 0.12 give 2000 + 120 = 2120.
                upHeight += CInt(ld * 1000)    '最好加上零层的联道梁的厚度
            End If
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            Dim jcply As Integer = GraphySizeClass.GetMTJPly(rec.type)
            dowHeight = upHeight - jcply
        End If

    End Sub
    '提取大理石的上下高
    Public Shared Sub GetDLCTUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ' The top comes from GetJCCPTUpHeight, and the depth from GetDLJCHeight looked up by the
        ' type's public id, e.g. 0 - 500 = -500.
        Dim jcHeight As Integer = GraphySizeClass.GetDLJCHeight(GetPubId(rec.type))
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - jcHeight
    End Sub
    '提取集水井
    Public Shared Sub GetJSJUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ' Identical computation to GetDLCTUDHeight: the foundation top minus the depth looked up
        ' by the type's public id.
        Dim jcHeight As Integer = GraphySizeClass.GetDLJCHeight(GetPubId(rec.type))
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - jcHeight
    End Sub
    '提取地沟
    Public Shared Sub GetHJDUDHeight(CadObj As CadCore, ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ' Same top, but the depth is GraphySizeClass.GetMTJPly for the record's type, as on
        ' GetMTJUDHeight's no-point path.
        Dim jcHeight As Integer = GraphySizeClass.GetMTJPly(rec.type)
        upHeight = GetJCCPTUpHeight(CadObj, fno, fid)
        dowHeight = upHeight - jcHeight
    End Sub
End Class
