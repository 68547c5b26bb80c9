' Finds the model elements around a stair, stair run or landing, and defines the data classes that
' the stair reinforcement calculation passes between its steps. The filters enlarge each part's
' bounding box, query the elements inside it while leaving out the given girders, drop elements
' whose location line is parallel to the run line (for runs only), and merge the results by
' element id. Small helpers convert Revit lines and arcs into GraphicsBlock objects and gather
' them into a union, shift points along a direction by a millimetre distance, and draw a test bar
' through a chain of points. Landings cache their cut shapes per rounded height, and girders cache
' their location graphic on first request.
Imports System.Windows
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CadLib.CAD2DDraw
Imports CadLib.CadEntityClass
Imports CadLib.CadOperateClass
Imports CadLib.CommandClass
Imports CadLib.ConstDefineClass
Imports CadLib.ContourClass
Imports CadLib.DbLayer
Imports CadLib.DrawArrayClass
Imports CadLib.DxfDrawClass
Imports CadLib.FileOperate
Imports CadLib.FormInterface
Imports CadLib.FormOperate
Imports CadLib.FormOperation
Imports CadLib.IniClass
Imports CadLib.LayerClass
Imports CadLib.MathMLib.MathClass
Imports CadLib.SelectClass
Imports CadLib.VectorClass
Imports CadLib.WinApi
Imports CadLib.XdataOperate
Imports Func.ConstrSceneClass
Imports Func.PolylineExClass
Imports Func.StandardTypeClass
Imports Func.ThreeDCalcClass
Imports Func.Vector3dClass
Imports Func.WindowsApiClass
Imports Graphics2DLib
Imports RebarFunc.RevitXDataOperateClass
Imports RevitFun.CreatePolylineClass
Imports RevitFun.Selection
Imports RevitLib.DrawRevitLineClass
Imports RevitLib.intersectid
Imports RevitLib.toDirshape
Imports RevitLib.tosolid
Imports SolveVex.Revit.RebarCreator.Models
Imports RebarLib.CadClass
Imports RebarLib.ConstDefineClass
Imports DevExpress.XtraEditors
Imports CadLib.MathGeometry
Imports RebarLib.ParamMgr
Imports RebarLib.TypeClassMgr

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Collects the elements near a stair, a single run or a single landing, excluding every
    ''' element in tempGirdersList. Results are merged in eleDic by integer id, so an element
    ''' touched by two runs or by a run and a landing appears once, kept in first-found order. Any
    ''' other element type returns an empty list.
    ''' </summary>
    Private Function FilterComponentsByBox(ByVal ele As Element, ByVal tempGirdersList As List(Of Element)) As List(Of Element)
        Dim excludeIds As New List(Of ElementId)
        For Each tempGirder As Element In tempGirdersList
            excludeIds.Add(tempGirder.Id)
        Next
        ' Keyed by ElementId.IntegerValue; the ContainsKey checks below keep Add from throwing on
        ' repeats.
        Dim eleDic As New Dictionary(Of Integer, Element)
        If TypeOf ele Is Stairs Then
            Dim runLineCol As New Collection
            ' Fills runLineCol with the run lines, which are read back below by each run id's
            ' string key.
            Call GetStairRunLine(m_doc, ele, runLineCol)
            Dim runIds As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsRuns(), List(Of ElementId))
            For Each runId As ElementId In runIds
                Dim stairRun As StairsRun = CType(m_doc.GetElement(runId), StairsRun)
                ' Runs use a box margin of 20, and landings a margin of 30.
                Dim runBox As BoundingBoxXYZ = RebarFunc.BoxRelate.GetElementBox(m_doc, stairRun, 20)
                Dim boxEles As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(m_doc, runBox, excludeIds).ToList()
                Dim runLine As GraphicsBlock = CType(runLineCol(runId.ToString()), GraphicsBlock)
                ' Only run hits are filtered by direction. Elements lying parallel to the run line
                ' are dropped, and elements crossing it are kept.
                Dim nonParallelCol As Collection = ExcludeParallel(m_doc, m_app, runLine, boxEles)
                For Each boxEle As Element In nonParallelCol
                    If Not eleDic.ContainsKey(boxEle.Id.IntegerValue) Then eleDic.Add(boxEle.Id.IntegerValue, boxEle)
                Next
            Next
            Dim landingIds As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsLandings(), List(Of ElementId))
            For Each landingId As ElementId In landingIds
                Dim landing As StairsLanding = CType(m_doc.GetElement(landingId), StairsLanding)
                Dim landingBox As BoundingBoxXYZ = RebarFunc.BoxRelate.GetElementBox(m_doc, landing, 30)
                Dim boxEles As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(m_doc, landingBox, excludeIds).ToList()
                ' Landing hits are not filtered by direction; every element in the enlarged
                ' landing box is kept.
                For Each boxEle As Element In boxEles
                    If Not eleDic.ContainsKey(boxEle.Id.IntegerValue) Then eleDic.Add(boxEle.Id.IntegerValue, boxEle)
                Next
            Next
        ElseIf TypeOf ele Is StairsRun Then
            Dim runLineCol As New Collection
            ' Even for a single run, GetStairRunLine is called so that the run's line can be
            ' looked up by its id string.
            Call GetStairRunLine(m_doc, ele, runLineCol)
            Dim stairRun As StairsRun = CType(ele, StairsRun)
            Dim runBox As BoundingBoxXYZ = RebarFunc.BoxRelate.GetElementBox(m_doc, stairRun, 20)
            Dim boxEles As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(m_doc, runBox, excludeIds).ToList()
            Dim runLine As GraphicsBlock = CType(runLineCol(stairRun.Id.ToString()), GraphicsBlock)
            Dim nonParallelCol As Collection = ExcludeParallel(m_doc, m_app, runLine, boxEles)
            For Each boxEle As Element In nonParallelCol
                If Not eleDic.ContainsKey(boxEle.Id.IntegerValue) Then eleDic.Add(boxEle.Id.IntegerValue, boxEle)
            Next
        ElseIf TypeOf ele Is StairsLanding Then
            Dim landing As StairsLanding = CType(ele, StairsLanding)
            Dim landingBox As BoundingBoxXYZ = RebarFunc.BoxRelate.GetElementBox(m_doc, landing, 30)
            Dim boxEles As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(m_doc, landingBox, excludeIds).ToList()
            For Each boxEle As Element In boxEles
                If Not eleDic.ContainsKey(boxEle.Id.IntegerValue) Then eleDic.Add(boxEle.Id.IntegerValue, boxEle)
            Next
        End If
        Dim resultList As List(Of Element) = eleDic.Values.ToList()
        Return resultList
    End Function

    ''' <summary>
    ''' Returns the elements whose positions fall in the solid's bounding box enlarged by exLen,
    ''' excluding the given girders. Unlike FilterComponentsByBox, it applies no parallel filter and
    ''' no merging.
    ''' </summary>
    Private Function FilterComponentsBySolidBox(ByVal solid As Solid, ByVal tempGirdersList As List(Of Element), ByVal exLen As Double) As List(Of Element)
        Dim excludeIds As New List(Of ElementId)
        For Each tempGirder As Element In tempGirdersList
            excludeIds.Add(tempGirder.Id)
        Next
        Dim solidBox As BoundingBoxXYZ = RebarFunc.BoxRelate.GetSolidBox(solid, exLen)
        Dim boxEles As List(Of Element) = RevitLib.RevitIntersectClass.GetElementByBox(m_doc, solidBox, excludeIds).ToList()
        Return boxEles
    End Function

    ''' <summary>
    ''' Opposite of ExcludeParallel: adds to the caller's girderCol only those girders whose
    ''' location graphic is parallel to templine. Because the collection is keyed by id string,
    ''' repeated calls accumulate without duplicates.
    ''' </summary>
    Private Sub GetLineToEleLists(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal getPTLgirders As IList(Of Element), ByVal templine As GraphicsBlock, ByRef girderCol As Collection)
        For Each girder As Element In getPTLgirders
            Dim girderLine As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, girder)
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(girderLine, templine) Then
                ' A VB Collection throws when Add reuses a key, so an existing id is skipped
                ' first.
                If girderCol.Contains(girder.Id.ToString()) Then Continue For
                girderCol.Add(girder, girder.Id.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns, keyed by id string, the elements whose location graphic is not parallel to lineObj.
    ''' An empty list gives an empty collection.
    ''' </summary>
    Public Function ExcludeParallel(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal lineObj As GraphicsBlock, ByVal listEle As List(Of Element)) As Collection
        Dim resultCol As New Collection
        For Each listElem As Element In listEle
            Dim elemLine As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, listElem)
            If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(elemLine, lineObj) Then
                If resultCol.Contains(listElem.Id.ToString()) Then Continue For
                resultCol.Add(listElem, listElem.Id.ToString())
            End If
        Next
        Return resultCol
    End Function

    ''' <summary>
    ''' Appends one GraphicsBlock for a Revit Line or Arc to objs, creating the array when it is
    ''' Nothing. Other curve types, or a conversion that yields Nothing, leave objs unchanged.
    ''' </summary>
    Private Sub ContructCurveToGraphicsBlock(ByVal curve As Curve, ByRef objs() As GraphicsBlock)
        Dim curveObj As GraphicsBlock = Nothing
        If TypeOf curve Is Autodesk.Revit.DB.Line Then
            Dim lineCol As New Collection
            lineCol.Add(CType(curve, Autodesk.Revit.DB.Line))
            Graphics2D.GetGraphyByObjCol(lineCol, curveObj)
            If curveObj Is Nothing Then Return
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ' Grows the array by one slot. For example, length 2 becomes upper bound 2 (length
                ' 3), and the new block goes into index 2.
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = curveObj
        ElseIf TypeOf curve Is Autodesk.Revit.DB.Arc Then
            Dim arcCol As New Collection
            arcCol.Add(CType(curve, Autodesk.Revit.DB.Arc))
            Graphics2D.GetGraphyByObjCol(arcCol, curveObj)
            If curveObj Is Nothing Then Return
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = curveObj
        End If
    End Sub

    ''' <summary>
    ''' Wraps the non-Nothing entries of objs into one UnionBlock. objs itself must not be Nothing,
    ''' because its Length is read. SetUnionDblMbr runs only after all members are added.
    ''' </summary>
    Private Function ConstructGraphy(ByVal objs() As GraphicsBlock) As GraphicsBlock
        Dim unionObj As New UnionBlock
        For i As Integer = 0 To objs.Length - 1
            If objs(i) Is Nothing Then Continue For
            unionObj.data.Add(objs(i))
        Next
        GraphicsMathLib.LayerObjectClass.SetUnionDblMbr(unionObj)
        Return unionObj
    End Function

    ''' <summary>
    ''' Shifts each point in place along lineVert, so the caller's array changes and the same array
    ''' is returned. Points flagged by IsXYZDblNothing keep their slot untouched.
    ''' </summary>
    Private Function GetMoveFbjArr(ByRef fbjArr() As XYZ, ByVal lineVert As XYZ, ByVal len As Double) As XYZ()
        For i As Integer = 0 To fbjArr.Length - 1
            If Func.ThreeDCalcClass.IsXYZDblNothing(fbjArr(i)) Then Continue For
            ' Dividing by 304.8 turns a millimetre length into Revit's internal feet. For example,
            ' len 600 passes about 1.9685.
            fbjArr(i) = Func.ThreeDCalcClass.GetExpendPt(fbjArr(i), lineVert, len / 304.8)
        Next
        Return fbjArr
    End Function

    ''' <summary>
    ''' Single-point form of GetMoveFbjArr; it returns a new point and leaves xyz as it is.
    ''' </summary>
    Private Function GetMoveFbjXyz(ByVal xyz As XYZ, ByVal lineVert As XYZ, ByVal len As Double) As XYZ
        Return Func.ThreeDCalcClass.GetExpendPt(xyz, lineVert, len / 304.8)
    End Function

    ''' <summary>
    ''' Builds a polyline bar through consecutive points on curEle using the first configured bar
    ''' type. N points give N-1 straight segments, so fewer than two points give an empty curve
    ''' list.
    ''' </summary>
    Private Sub CreateTestRebar(ByVal arrXyz() As XYZ, Optional ByVal normal As XYZ = Nothing)
        ' ElementAtOrDefault yields Nothing when no bar types are registered.
        Dim barType As RebarBarType = ParamMgr.RvtRebarParam.BarTypes.Values.ElementAtOrDefault(0)
        Dim curves As New List(Of Curve)
        Dim testRebar As Rebar
        For i As Integer = 0 To arrXyz.Length - 2
            curves.Add(Autodesk.Revit.DB.Line.CreateBound(arrXyz(i), arrXyz(i + 1)))
        Next
        ' Both hook orientations are Left, and normal may stay Nothing when the caller omits it.
        testRebar = CreateReBarByCurve(curEle, barType, curves, normal, RebarStyle.Standard, Nothing, Nothing, RebarHookOrientation.Left, RebarHookOrientation.Left, True, True)
        GetRebarPro(testRebar, "", curEle)
    End Sub

    ''' <summary>
    ''' Plain holder of one run's slope geometry with no logic of its own. Vectors start as Nothing
    ''' and ratios as 0, so readers must check them before use or division.
    ''' </summary>
    Public Class StairCalcParaClass
        Public startXyz As XYZ = Nothing '楼段起点
        Public endXyz As XYZ = Nothing '楼段终点
        Public offsetHeight As Double = 0 '楼梯梁相对于楼段起点的横向距离
        Public bevalVert As XYZ = Nothing '斜角方向的单位向量
        Public moveVert As XYZ = Nothing '竖直向上的方向向量
        Public lineVert As XYZ = Nothing '铅垂向下的方向向量
        Public SinValue As Double = 0 '正弦值，在划线模式下，等于直角三角形的对边除以斜边，在划面积模式下，等于垂直投影长度除以斜边
        Public CosValue As Double = 0 '余弦值，在划线模式下，等于直角三角形的邻边除以斜边，在划面积模式下，等于水平投影长度除以斜边
        Public TanValue As Double = 0 '正切值，等于直角三角形的对边除以邻边
        Public Solid As Solid
        Public spt As PointDouble
        Public ept As PointDouble
    End Class

    ''' <summary>
    ''' Describes one stair run. PreLandClass and nextLandClass link it to the landing records
    ''' before and after it, and stay Nothing when no landing is attached.
    ''' </summary>
    Public Class StairRunClass
        Public index As Integer = 0
        Public stairRun As Element = Nothing
        Public value As String = "" '梯段名称
        Public note As String = "" '梯段标注
        Public BaseElevation As Double = 0 '梯段起点相对层高
        Public len As Double = 0 '梯段水平长度
        Public tdWidth As Double = 0 '梯段宽度
        Public tdHeight As Double = 0 '梯段高度
        Public tbWidth As Double = 0 '踏步宽度
        Public tbHeight As Double = 0 '踏步高度
        Public tbCount As Integer = 0 '踏步个数
        Public StrudDeep As Double = 0 '截面计算厚度
        Public IsTmBeg As Boolean = False '起点处是不是有平台
        Public IsTmEnd As Boolean = False '终点处是不是有平台
        Public UpGrider As Element = Nothing '梯板起点处的梁
        Public DownGrider As Element = Nothing '梯板终点处的梁
        Public solid As Solid = Nothing
        ''' <summary>
        ''' Keyed by a Double height value, with each entry holding an array of tread-midpoint
        ''' graphics.
        ''' </summary>
        Public midTopDic As Dictionary(Of Double, GraphicsBlock()) = Nothing   '踏面中点层表
        Public lowTopZ As Double = 0 '最低点标高
        Public PreLandClass As StairLandClass = Nothing
        Public nextLandClass As StairLandClass = Nothing
    End Class
    ''' <summary>
    ''' Describes one landing and the girders and walls that cut it. oriObj must be a UnionBlock
    ''' whose data indexes match the keys of landGirderDic and landWallDic.
    ''' </summary>
    Public Class StairLandClass
        Public stairLand As Element = Nothing
        Public BaseElevation As Double = 0 '起点相对层高
        Public Height As Double = 0 '高度
        Public solid As Solid = Nothing
        ''' <summary>
        ''' Maps a landing sub-part index in oriObj to the elements intersecting that sub-part.
        ''' </summary>
        Public landGirderDic As Dictionary(Of Integer, Collection) = Nothing
        Public landWallDic As Dictionary(Of Integer, Collection) = Nothing
        Public oriObj As GraphicsBlock = Nothing
        Public rAng As Double = 0 '梯板矩形旋转角度
        Public paraDic As Dictionary(Of String, String) = Nothing
        Public axisCol As Collection = Nothing
        Public maxZ As Double = 0
        Public topObj As GraphicsBlock = Nothing
        Public cpt As PointDouble = Nothing
        Public maxMbrLen As Double = 0 '最大墙柱长度
        Public jmxz As String = ""
        ''' <summary>
        ''' Private per-landing cache of cut dictionaries, keyed by the rounded height string.
        ''' </summary>
        Dim GirderCutCol As New Collection
        ''' <summary>
        ''' Returns the cut shapes of girders and walls at height tempH, computed once per rounded
        ''' height and served from GirderCutCol afterwards. The cache key ignores IntersectEleDic,
        ''' so a later call at the same rounded height returns the first result even with a
        ''' different dictionary.
        ''' </summary>
        Public Function GetLandCutObjs(ByVal IntersectEleDic As Dictionary(Of Integer, GirderInfoClass), ByVal tempH As Double) As Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock))
            ' CInt rounds to the nearest integer, with halves going to even. Both 1199.6 and
            ' 1200.4 become "1200" and share one cache entry.
            Dim tempSn As String = CInt(tempH)
            Dim cutDic As Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock)) = Nothing
            If GirderCutCol.Contains(tempSn) = False Then
                cutDic = New Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock))
                ' Girders and walls write into the same cutDic, so their results for one sub-part
                ' end up in one inner dictionary.
                Call GetIntersectElemInfo(landGirderDic, IntersectEleDic, tempH, cutDic)
                Call GetIntersectElemInfo(landWallDic, IntersectEleDic, tempH, cutDic)
                GirderCutCol.Add(cutDic, tempSn)
            Else
                cutDic = GirderCutCol(tempSn)
            End If
            Return cutDic
        End Function


        ''' <summary>
        ''' For each landing sub-part, finds every intersecting element known in IntersectEleDic
        ''' whose height range covers tempH. It builds a cut area from the overlap line between the
        ''' sub-part and the element's top outline, stored under the element id.
        ''' </summary>
        Private Sub GetIntersectElemInfo(ByVal landIntersectDic As Dictionary(Of Integer, Collection), ByVal IntersectEleDic As Dictionary(Of Integer, GirderInfoClass), ByVal tempH As Double,
                                         ByRef reCutDic As Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock)))
            If landIntersectDic IsNot Nothing Then
                For Each keyValue As KeyValuePair(Of Integer, Collection) In landIntersectDic
                    Dim landSubId As Integer = keyValue.Key
                    Dim landIntersectCol As Collection = keyValue.Value
                    ' Indexes the union by the dictionary key, so a key beyond the union's data
                    ' range throws.
                    Dim landObj As GraphicsBlock = CType(oriObj, UnionBlock).data(landSubId)
                    Dim reCutObjDic As Dictionary(Of Integer, GraphicsBlock) = Nothing
                    If reCutDic.ContainsKey(landSubId) = True Then
                        reCutObjDic = reCutDic(landSubId)
                    Else
                        reCutObjDic = New Dictionary(Of Integer, GraphicsBlock)
                        ' The new inner dictionary is registered before filling, so a sub-part
                        ' with no valid cuts still gets an empty entry.
                        reCutDic.Add(landSubId, reCutObjDic)
                    End If
                    For Each intsFemElem As Element In landIntersectCol
                        If intsFemElem Is Nothing Then Continue For
                        If IntersectEleDic IsNot Nothing AndAlso IntersectEleDic.ContainsKey(intsFemElem.Id.IntegerValue) = True Then
                            Dim intersectGidrer As GirderInfoClass = IntersectEleDic(intsFemElem.Id.IntegerValue)
                            ' The range is inclusive at both ends. For example, a girder with
                            ' mLowH 2800 and mTopH 3000 is used for tempH 2800 and 3000, but not
                            ' for 3001.
                            If tempH <= intersectGidrer.mTopH AndAlso tempH >= intersectGidrer.mLowH Then
                                Dim topObj As GraphicsBlock = intersectGidrer.topObj
                                Dim mIntersectLine() As GraphicsBlock = RebarFunc.GraphicOperation.GetLineOverGraphy(landObj, topObj)
                                ' A cut needs exactly one overlap line. Zero or several lines
                                ' trigger a retry with the top outline extended toward the
                                ' landing, and if that also fails the element is skipped.
                                If mIntersectLine Is Nothing OrElse mIntersectLine.Count <> 1 Then
                                    mIntersectLine = Nothing
                                    Dim exTopObj As GraphicsBlock = RebarFunc.GraphicOperation.ExtendLineAreaObj(landObj, topObj)
                                    If exTopObj Is Nothing Then Continue For
                                    mIntersectLine = RebarFunc.GraphicOperation.GetLineOverGraphy(landObj, exTopObj)
                                    If mIntersectLine Is Nothing OrElse mIntersectLine.Length <> 1 Then Continue For
                                    ' The extended outline replaces the original, so the cut area
                                    ' is built from the same shape that produced the line.
                                    topObj = exTopObj
                                End If
                                Dim reCutObj As GraphicsBlock = RebarFunc.GraphicOperation.ConstructLineAreaObj(mIntersectLine(0), topObj)
                                If reCutObj Is Nothing Then Continue For
                                ' Add throws if the same element id reaches one sub-part twice,
                                ' for example when it is listed under the same key in both
                                ' landGirderDic and landWallDic.
                                reCutObjDic.Add(intsFemElem.Id.IntegerValue, reCutObj)
                            End If
                        End If
                    Next
                Next
            End If

        End Sub
    End Class

    ''' <summary>
    ''' Holds one girder's size, solid, outline and height range. mTopH and mLowH form the inclusive
    ''' band that GetIntersectElemInfo checks against the landing height.
    ''' </summary>
    Public Class GirderInfoClass
        Public Girder As Element = Nothing
        Public width As Double = 0  '宽度
        Public height As Double = 0 '高度
        Public solid As Solid = Nothing
        Public colProfile As Collection = Nothing   '形体轮廓
        Public topObj As GraphicsBlock = Nothing    '轮廓图元
        Public mTopH As Double = 0
        Public mLowH As Double = 0
        Private _Location As GraphicsBlock = Nothing
        ''' <summary>
        ''' Computes the location graphic on first call and reuses it afterwards. A Nothing girder
        ''' returns Nothing without caching, and a Nothing result is recomputed on every call.
        ''' </summary>
        Public Function GetGirderLocation(ByVal m_doc As Document) As GraphicsBlock
            If _Location Is Nothing Then
                If Girder Is Nothing Then Return Nothing
                _Location = Graphics2D.GetLocationGraphy(m_doc, m_doc.Application, Girder)
            End If
            Return _Location
        End Function

        Public Sub New()
        End Sub

        Public Sub New(ByVal elem As Element, ByVal width As Double, ByVal height As Double, ByVal solid As Solid, ByVal colProfile As Collection, ByVal topObj As GraphicsBlock, ByVal lTopH As Double,
                       ByVal lLowH As Double)
            Girder = elem
            ' Math.Round uses banker's rounding, so 250.5 is stored as 250 and 251.5 as 252.
            Me.width = Math.Round(width)
            Me.height = Math.Round(height)
            Me.solid = solid
            Me.colProfile = colProfile
            Me.topObj = topObj
            mTopH = lTopH
            mLowH = lLowH
        End Sub
    End Class
    ''' <summary>
    ''' Pairs two neighbouring runs with their calculation parameters at one run index. The
    ''' parameterless constructor leaves every link as Nothing.
    ''' </summary>
    Public Class RunEtTypeClass
        Public index As Integer = 0 '梯段索引
        Public preRunClass As StairRunClass = Nothing
        Public preCalcPara As StairCalcParaClass = Nothing
        Public nextRunClass As StairRunClass = Nothing
        Public nextCalcPara As StairCalcParaClass = Nothing
        Public Sub New()

        End Sub
        Public Sub New(ByVal index As Integer, ByVal preRun As StairRunClass, ByVal preCalc As StairCalcParaClass, ByVal nextRun As StairRunClass, ByVal nextCalc As StairCalcParaClass)
            Me.index = index
            preRunClass = preRun
            preCalcPara = preCalc
            nextRunClass = nextRun
            nextCalcPara = nextCalc
        End Sub
    End Class
    Partial Public Class NegTendonsClass
        Public name As String = ""
        Public fbjValue As String = "" '负筋标注
        Public index As Integer = 0 '索引号
        Public oriLineAngle As Double = 0
        Public lineAngle As Double = 0
        Public farPt As PointDouble  '负筋最远点
        Public mAng As Double = 0
        Public ps() As PointDouble = Nothing
        Public foldAng As Double = 0 '负筋放置角度

    End Class
End Class
