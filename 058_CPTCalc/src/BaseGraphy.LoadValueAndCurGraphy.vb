' Builds the current element's 2D outline (CurGraphy) and type record, and answers lookups for
' count items and user-defined rule lists. LoadValue is the entry point. It resets a shared
' collection and resolves the element's class name. It then picks one outline strategy from the
' location kind and class, and runs two fallback passes that act only while CurGraphy is still
' Nothing. After that it stores the class name in the shared CurType and fills CurRec and
' curValue. GetAppliedCountItem reads CurType and CurRec, so it depends on LoadValue running
' first. GetHjdAreaGraphy caches outlines in the shared colComponentAreaGraphy, keyed by element
' id.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports funcs = FuncIxreVik.PubModule

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 加载当前构件的轮廓及类型信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadValue() As Boolean
        ' Replaced with a new empty collection on every load, so nothing stored there for a
        ' previously loaded element carries over.
        ElevationLib.MemoryProperDataClass.colGirderExtensionLineGraphy = New Collection
        Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "")
        Dim judge As New Judgement
        ' Branch order matters: a curve-located element whose class is an area element skips this
        ' branch and is handled by the point branch, as is any linear class. A Group reaches
        ' GetCurGraphyOfGroup only when none of the earlier tests match.
        If TypeOf curEle.Location Is LocationCurve AndAlso Not judge.IsAreaElem(classname) Then
            GetCurGraphyOfLocationCurve(judge, classname)
        ElseIf TypeOf curEle.Location Is LocationPoint OrElse judge.IsLinearElem(classname) OrElse judge.IsAreaElem(classname) Then
            GetCurGraphyOfLocationPoint(judge, classname)
        ElseIf TypeOf curEle Is Group Then
            ' classname is passed ByRef here, so it may come back as the class name of a hjd
            ' element found inside the group; everything below then uses that class.
            GetCurGraphyOfGroup(classname)
        Else
            GetCurGraphyOfOthers(judge, classname)
        End If
        ' Both passes always run, but each does something only when CurGraphy is still Nothing, so
        ' they form an ordered chain of fallbacks: special first, then user-defined.
        GetCurGraphyOfSpecial(judge, classname)
        GetCurGraphyOfUserDefined(judge, classname)
        ' CurType is written before the length check, so it is updated even when LoadValue then
        ' returns False; GetAppliedCountItem skips its class-keyed lookups when CurType has no
        ' characters.
        ElevationLib.MemoryProperDataClass.CurType = classname
        If classname.Length = 0 Then
            Return False
        End If
        ' A fresh record is created for each load, and GetGraphyRec fills its type field; curValue
        ' is filled only if that call succeeds.
        CurRec = New CadLib.GraphyRec
        If Not GetGraphyRec(judge, classname) Then
            Return False
        End If
        GetCurValueComponentType()
        Return True
    End Function

#Region "楼板的特殊处理"

    ''' <summary>
    ''' 获取当前的基本轮廓
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfLocationCurve(judge As Judgement, classname As String)
        ' HJD and pole classes take an area outline, written into CurGraphy through the ByRef
        ' argument, and skip the girder step below.
        If judge.IsHJD(classname) OrElse judge.IsPole(classname) Then
            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, CurGraphy)
            Return
        End If
        ' The element's line outline is built first; for main girders and JCL it is then replaced
        ' by the outline from ConstructBigGirderLocationGraphy, which also receives
        ' colGirderInterParam.
        CurGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
        If judge.IsMainGirder(classname) OrElse judge.IsJCL(classname) Then
            CurGraphy = GirderBase.ConstructBigGirderLocationGraphy(curEle, CurGraphy, colGirderInterParam)
        End If
    End Sub
    ''' <summary>
    ''' 获取当前的基本轮廓
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfLocationPoint(judge As Judgement, classname As String)
        ' JSJ uses the upper outline and MCD the door/window location outline; any other class
        ' tries the bottom area outline first and uses the upper outline only if that is Nothing.
        If judge.IsJSJ(classname) Then
            CurGraphy = GetUpGraphy(m_doc, m_app, curEle)
        ElseIf judge.IsMCD(classname) Then
            CurGraphy = ConstructDoorWindowLocation(m_doc, curEle)
        Else
            CurGraphy = GetBoardBottomAreaObj(curEle)
            If CurGraphy Is Nothing Then
                CurGraphy = GetUpGraphy(m_doc, m_app, curEle)
            End If
        End If
        ' For linear classes, whatever was built above is overwritten with the line outline. The
        ' main-girder test here uses the overload that takes the document and element rather than
        ' the class name.
        If judge.IsLinearElem(classname) Then '线形要素
            CurGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
            If judge.IsMainGirder(m_doc, curEle) Then
                CurGraphy = GirderBase.ConstructBigGirderLocationGraphy(curEle, CurGraphy, colGirderInterParam)
            End If
        End If
    End Sub
    ''' <summary>
    '''获取组中构件的当前轮廓
    ''' </summary>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfGroup(ByRef classname As String)
        ' When the group holds a hjd element, both the outline and the class name come from that
        ' element rather than from the group.
        Dim hjd As Element = GetHjdElemInGroup(m_doc, curEle)
        If hjd IsNot Nothing Then
            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, hjd, CurGraphy)
            classname = ElevationLib.MemoryProperDataClass.GetComponentClassName(hjd, m_doc, "")
        End If
        ' Also reached when a hjd element was found but its area outline came back Nothing.
        If CurGraphy Is Nothing Then
            CurGraphy = GetDecorateObj(m_doc, m_app, curEle)
        End If
    End Sub
    ''' <summary>
    ''' 获取当前的轮廓
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfOthers(judge As Judgement, classname As String)
        ' LG uses the handrail outline and stair or stair-run classes use the stair outline; any
        ' other class tries the bottom area outline, then the top one.
        If judge.IsLG(classname) Then
            CurGraphy = GetHandRailsGraphy(curEle)
        ElseIf judge.IsStair(classname) OrElse judge.IsStairRun(classname) Then '楼梯
            CurGraphy = GetStairsGraphy(curEle)
        Else
            CurGraphy = GetBoardBottomAreaObj(curEle)
            If CurGraphy Is Nothing Then
                CurGraphy = GetBoardTopAreaObj(curEle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 获取当前的轮廓
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfSpecial(judge As Judgement, ByRef classname As String)
        ' Covers groups that an earlier branch handled because of their location or class; other
        ' elements get their area outline through the ByRef argument.
        If CurGraphy Is Nothing Then
            If TypeOf curEle Is Group Then
                GetCurGraphyOfGroup(classname)
            Else
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, CurGraphy)
            End If
        End If
        ' Last geometric fallback: the largest-area outline that CalcGeometry2D finds for the
        ' element.
        If CurGraphy Is Nothing Then
            CurGraphy = CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, curEle)
        End If
    End Sub
    ''' <summary>
    ''' 获取当前的轮廓
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <remarks></remarks>
    Public Sub GetCurGraphyOfUserDefined(judge As Judgement, ByRef classname As String)
        ' Final fallback when no geometry gave an outline: main girder and TXJC classes get a
        ' user-defined linear outline, and every other class gets a user-defined area outline.
        If CurGraphy Is Nothing Then
            If judge.IsMainGirder(classname) OrElse judge.IsTXJC(classname) Then
                CurGraphy = CalcGeometry2D.ConstructUserDefinedLinearGraphy(m_doc, curEle)
            Else
                CurGraphy = CalcGeometry2D.ConstructUserDefinedAreaGraphy(m_doc, curEle)
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' 获取楼板内的回填土区域轮廓面域
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="hjd"></param>
    ''' <param name="graphy"></param>
    ''' <remarks></remarks>
    Public Sub GetHjdAreaGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal hjd As Element, ByRef graphy As CadLib.GraphicsBlock)
        ' Cache keyed by the element id as a string. A hit returns the stored outline without
        ' touching geometry, including an outline that was stored as Nothing.
        If ElevationLib.MemoryProperDataClass.colComponentAreaGraphy.Contains(CStr(hjd.Id.IntegerValue)) Then
            Dim curValue As ElevationLib.MemoryProperDataClass.ComponentAreaGraphy = ElevationLib.MemoryProperDataClass.colComponentAreaGraphy.Item(CStr(hjd.Id.IntegerValue))
            graphy = curValue.areaGraphy
        Else
            Dim curValue As New ElevationLib.MemoryProperDataClass.ComponentAreaGraphy
            If TypeOf (hjd) Is FilledRegion Then
                ' A filled region has no solid to inspect, so its upper outline is used directly.
                graphy = GetUpGraphy(m_doc, m_app, hjd)
            Else
                Dim curCaseSolid As Solid
                curCaseSolid = CalcGeometry3D.ExtraSolid(hjd)
                ' Returns without adding a cache entry, so the next call for this element tries
                ' the solid again.
                If curCaseSolid Is Nothing OrElse curCaseSolid.Faces.Size = 0 Then
                    Return
                End If
                For Each curFace As Face In curCaseSolid.Faces
                    If TypeOf (curFace) Is Autodesk.Revit.DB.PlanarFace Then
                        ' The normal is sampled at the face's mid parameter. A Z component not
                        ' below PRECISION means the face points upward. The angle tests then keep
                        ' faces tilted up to 60 degrees from horizontal, with PRECISION allowing
                        ' for the boundary. Examples: a normal (0,0,1) is at 0 degrees and is
                        ' kept; (0.87,0,0.5) is at about 60 degrees and is kept through the
                        ' boundary test; (1,0,0.1) is at about 84 degrees and is skipped.
                        If Not curFace.ComputeNormal(New UV(0.5, 0.5)).Z < PRECISION Then
                            If curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < Math.PI / 3 OrElse
                            curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) > Math.PI * 2 / 3 OrElse
                            Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI / 3) < PRECISION OrElse
                            Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI * 2 / 3) < PRECISION Then
                                Dim curLineArcCol As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(curFace)
                                If curLineArcCol IsNot Nothing AndAlso curLineArcCol.Count <> 0 Then
                                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(curLineArcCol, graphy)
                                    ' Only the first qualifying face whose edges give a non-empty
                                    ' line/arc collection is used, so Revit's face order decides
                                    ' which face that is.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' If no face qualified, graphy still holds whatever value the caller passed in, and
            ' that value is what gets cached.
            curValue.areaGraphy = graphy
            ' The key was confirmed absent above, so Collection.Add does not hit a duplicate key
            ' here.
            ElevationLib.MemoryProperDataClass.colComponentAreaGraphy.Add(curValue, CStr(hjd.Id.IntegerValue))
        End If
    End Sub
    ''' <summary>
    ''' 获取直接式钢板的轮廓
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDirectShapeHJDAreaObj(elem As Element) As Collection
        ' Solids are taken at Fine detail. When none are returned, an empty collection is returned
        ' rather than Nothing.
        Dim listSolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim col As New Collection
        If listSolid Is Nothing Then Return col
        For Each curSolid As Solid In listSolid
            For Each curFace As Face In curSolid.Faces
                '法兹判断平系列的水平面
                If Not curFace.ComputeNormal(New UV(0.5, 0.5)).Z < PRECISION Then
                    If curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < Math.PI / 3 OrElse
                    curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) > Math.PI * 2 / 3 OrElse
                    Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI / 3) < PRECISION OrElse
                    Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI * 2 / 3) < PRECISION Then

                        ' Each edge loop of a qualifying face, inner loops included, becomes its
                        ' own entry in the result, so one face with a hole adds two entries.
                        For Each edgeLoop As EdgeArray In curFace.EdgeLoops
                            Dim faceGraphy As CadLib.GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy(edgeLoop)
                            If faceGraphy IsNot Nothing Then
                                col.Add(faceGraphy)
                            End If
                        Next
                    End If
                End If
            Next
        Next

        Return col
    End Function

    ''' <summary>
    ''' 获取当前构件的类型记录
    ''' </summary>
    ''' <param name="judge"></param>
    ''' <param name="classname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGraphyRec(judge As Judgement, classname As String) As Boolean
        ' Resolves CurRec.type. HJD groups use their group type id, and a missing group type id is
        ' one of only two ways this function returns False.
        If TypeOf curEle Is Group AndAlso judge.IsHJD(classname) Then
            Dim groupTypeId As ElementId = RevitLib.RevitClass.GetGroupTypeId(m_doc, curEle, classname)
            If groupTypeId Is Nothing Then
                Return False
            End If
            CurRec.type = DatabaseHelper.GetpubIdByRevitId(groupTypeId.IntegerValue)
        ElseIf judge.IsHJD(classname) Then
            If TypeOf curEle Is Group Then
                Dim hjdElem As Element = GetHjdElemInGroup(m_doc, curEle)
                If hjdElem IsNot Nothing Then CurRec.type = DatabaseHelper.GetpubIdByRevitId(hjdElem.GetTypeId().IntegerValue)
            ElseIf curEle.GetTypeId().IntegerValue = -1 Then
                CurRec.type = DatabaseHelper.GetpubIdByRevitId(curEle.Id.IntegerValue)
            Else
                CurRec.type = DatabaseHelper.GetpubIdByRevitId(curEle.GetTypeId().IntegerValue)
            End If
        ElseIf curEle.GetTypeId().IntegerValue = -1 Then
            CurRec.type = DatabaseHelper.GetpubIdByRevitId(curEle.Id.IntegerValue)
        Else
            CurRec.type = DatabaseHelper.GetpubIdByRevitId(curEle.GetTypeId().IntegerValue)
        End If
        ' A group whose lookup gave 0 gets a second try through its group type id; failing to find
        ' one returns False.
        If CurRec.type = 0 AndAlso TypeOf curEle Is Group Then
            Dim typeId As ElementId = RevitLib.RevitClass.GetGroupTypeId(m_doc, curEle, classname)
            If typeId Is Nothing Then
                Return False
            End If
            CurRec.type = DatabaseHelper.GetpubIdByRevitId(typeId.IntegerValue)
        End If
        ' Still unresolved: a hjd element inside curEle is looked up by its type id and name. The
        ' class name used here and in the test is taken from curEle, not from the hjd element.
        If CurRec.type = 0 Then
            Dim hjd As Element = GetHjdElemInGroup(m_doc, curEle)
            Dim hjdClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "")
            If hjd IsNot Nothing AndAlso judge.IsHJD(hjdClassName) Then
                CurRec.type = SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(hjd.GetTypeId().IntegerValue, hjd.Name, hjdClassName)
            End If
        End If
        ' JKKW classes are re-resolved by element name with a type id of 0, replacing the type
        ' found above.
        If CurRec.type <> 0 Then
            Dim cptClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "")
            If judge.IsJKKW(cptClassName) Then
                CurRec.type = SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(0, curEle.Name, cptClassName)
            End If
        End If
        ' Returns True even when CurRec.type is still 0, so callers must not take True to mean a
        ' type was found.
        Return True
    End Function

    ''' <summary>
    ''' 获取当前构件的类别和名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCurValueComponentType()
        ' The class name is recomputed from curEle, so it can differ from the hjd class name that
        ' LoadValue may have used. The caption is read from the element's type.
        curValue.cptClass = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "")
        curValue.Caption = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), "", m_doc)
    End Sub

    ''' <summary>
    ''' 获取当前构件适用的计算项目
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppliedCountItem() As Collection
        ' Count item names are merged from three class-keyed tables and one table keyed by
        ' CurRec.type. The key equals the name, so duplicates are skipped and first-seen order is
        ' kept. Example: A,B from calcCount and B,C from calcCountQD give A,B,C.
        Dim col As New Collection
        If ElevationLib.MemoryProperDataClass.CurType.Length > 0 AndAlso floorParam.calcCount.Contains(ElevationLib.MemoryProperDataClass.CurType) Then
            For Each item As Object In CType(floorParam.calcCount(ElevationLib.MemoryProperDataClass.CurType), Collection)
                If Not col.Contains(CStr(CallByName(item, "", CallType.Get))) Then
                    col.Add(CallByName(item, "", CallType.Get), CStr(CallByName(item, "", CallType.Get)))
                End If
            Next
        End If
        If ElevationLib.MemoryProperDataClass.CurType.Length > 0 AndAlso floorParam.calcCountQD.Contains(ElevationLib.MemoryProperDataClass.CurType) Then
            For Each item As Object In CType(floorParam.calcCountQD(ElevationLib.MemoryProperDataClass.CurType), Collection)
                If Not col.Contains(CStr(CallByName(item, "", CallType.Get))) Then
                    col.Add(CallByName(item, "", CallType.Get), CStr(CallByName(item, "", CallType.Get)))
                End If
            Next
        End If
        If ElevationLib.MemoryProperDataClass.CurType.Length > 0 AndAlso floorParam.enterpriseCalcCount.Contains(ElevationLib.MemoryProperDataClass.CurType) Then
            For Each item As Object In CType(floorParam.enterpriseCalcCount(ElevationLib.MemoryProperDataClass.CurType), Collection)
                If Not col.Contains(CStr(CallByName(item, "", CallType.Get))) Then
                    col.Add(CallByName(item, "", CallType.Get), CStr(CallByName(item, "", CallType.Get)))
                End If
            Next
        End If
        ' Relies on CurRec having been assigned by LoadValue; the type number is converted to a
        ' string to match this table's keys.
        If floorParam.item.Contains(CStr(CurRec.type)) Then
            For Each countItem As CptLib.FloorCountItemClass In CType(floorParam.item(CStr(CurRec.type)), Collection)
                If Not col.Contains(countItem.countItemname) Then
                    col.Add(countItem.countItemname, countItem.countItemname)
                End If
            Next
        End If
        Return col
    End Function

    ''' <summary>
    ''' Empty by default; derived classes override it to perform their calculation.
    ''' </summary>
    Public Overridable Sub Calc()
    End Sub

    ''' <summary>
    ''' Empty by default; derived classes override it to gather intersecting components.
    ''' </summary>
    Public Overridable Sub InitIntersectComponent()
    End Sub

    ''' <summary>
    ''' 获取与当前构件同一标高的填充区域
    ''' </summary>
    ''' <param name="colHjd"></param>
    ''' <param name="isBase"></param>
    ''' <remarks></remarks>
    Public Sub GetFilledRegionHJD(ByRef colHjd As Collection, isBase As Boolean)
        ' The level of the current element is the one regions are matched against; when isBase is
        ' False and the class test passes, it is replaced through GetFormerLevel.
        Dim curLevel As Element = Elevation.GetGirderElementElevation(m_doc, curEle, listProjectLevel)
        If Not curValue.cptClass.Contains("") AndAlso Not isBase Then
            curLevel = Elevation.GetFormerLevel(funcs.doc, CType(curLevel, Level), listProjectLevel)
        End If
        If curLevel IsNot Nothing Then
            ' Every FilledRegion in the detail component category of funcs.doc is scanned, and
            ' each region's level is compared to curLevel by integer id.
            Dim listRegion As List(Of Element) = CType(New FilteredElementCollector(funcs.doc).OfClass(GetType(FilledRegion)).OfCategory(BuiltInCategory.OST_DetailComponents).ToElements(), List(Of Element))
            If listRegion IsNot Nothing AndAlso listRegion.Count <> 0 Then
                For Each region As Element In listRegion
                    Dim regionClass As String = RevitLib.RevitDBOClass.GetProperValue(region, funcs.doc, "")
                    If regionClass.Contains("") Then
                        If Not isBase OrElse regionClass <> "" Then
                            Dim regionLevel As Level = GetFilledRegionHJDLevel(region)
                            If regionLevel IsNot Nothing AndAlso curLevel.Id.IntegerValue = regionLevel.Id.IntegerValue Then
                                ' colHjd is appended to, not cleared, so regions are added after
                                ' any entries the caller already had.
                                colHjd.Add(region)
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取自定义的计算规则
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="countItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserDefineRule([type] As String, countItem As String) As ArrayList
        ' The rule is looked up under the key type & countItem. An empty type gives an empty list.
        Dim arrRule As New ArrayList
        If [type].Length > 0 AndAlso floorParam.userDefineRuleItem.Contains([type] & countItem) Then
            Dim formula As String = CType(floorParam.userDefineRuleItem([type] & countItem), CptLib.ModelCalcRule).formula
            If formula IsNot Nothing AndAlso formula.Length > 0 Then
                formula = formula.Replace("", "")
                formula = formula.Replace("", "")
                formula = formula.Trim()
                ' Only the full-width semicolon splits rules. Duplicates are dropped in first-seen
                ' order, so r1；r2；r1 gives r1, r2.
                Dim rules As String() = formula.Split(New Char() {"；"c})
                If rules IsNot Nothing AndAlso rules.Length > 0 Then
                    For Each rule As String In rules
                        If Not arrRule.Contains(rule) Then
                            arrRule.Add(rule)
                        End If
                    Next
                End If
            End If
        End If
        Return arrRule
    End Function

    ''' <summary>
    ''' 获取自定义的计算规则及清单计算规则，并判断两者是否一致
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="countItem"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="arrQDRule"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserDefineRule([type] As String, countItem As String, ByRef arrRule As ArrayList, ByRef arrQDRule As ArrayList) As Boolean
        ' Both lists are always reassigned, so the caller gets fresh lists even when type is empty
        ' and both stay empty.
        arrRule = New ArrayList
        arrQDRule = New ArrayList
        If [type].Length > 0 Then
            If floorParam.userDefineRuleItem.Contains([type] & countItem) Then
                Dim formula As String = CType(floorParam.userDefineRuleItem([type] & countItem), CptLib.ModelCalcRule).formula
                If formula IsNot Nothing AndAlso formula.Length > 0 Then
                    formula = formula.Replace("", "")
                    formula = formula.Replace("", "")
                    formula = formula.Trim()
                    Dim rules As String() = formula.Split(New Char() {"；"c})
                    If rules IsNot Nothing AndAlso rules.Length > 0 Then
                        For Each rule As String In rules
                            If Not arrRule.Contains(rule) Then
                                arrRule.Add(rule)
                            End If
                        Next
                    End If
                End If
            End If
            ' The list-rule table is read independently of the user-defined table, so either list
            ' may be filled while the other stays empty.
            If floorParam.userDefineRuleItemQD.Contains([type] & countItem) Then
                Dim formulaQD As String = CType(floorParam.userDefineRuleItemQD([type] & countItem), CptLib.ModelCalcRule).formula
                If formulaQD IsNot Nothing AndAlso formulaQD.Length > 0 Then
                    formulaQD = formulaQD.Replace("", "")
                    formulaQD = formulaQD.Replace("", "")
                    formulaQD = formulaQD.Trim()
                    Dim rulesQD As String() = formulaQD.Split(New Char() {"；"c})
                    If rulesQD IsNot Nothing AndAlso rulesQD.Length > 0 Then
                        For Each ruleQD As String In rulesQD
                            If Not arrQDRule.Contains(ruleQD) Then
                                arrQDRule.Add(ruleQD)
                            End If
                        Next
                    End If
                End If
            End If
        End If
        ' Both lists are duplicate-free, so equal counts plus every arrRule entry being in
        ' arrQDRule means the same set in any order. Examples: a,b against b,a gives True; a
        ' against a,b gives False on count; two empty lists give True.
        If arrRule.Count <> arrQDRule.Count Then
            Return False
        ElseIf arrRule.Count = 0 AndAlso arrQDRule.Count = 0 Then
            Return True
        Else
            For Each rule As String In arrRule
                If Not arrQDRule.Contains(rule) Then
                    Return False
                End If
            Next
            Return True
        End If
    End Function

End Class
