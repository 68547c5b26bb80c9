' Works out how much slab material sits on a girder's plan outline within the girder's height
' band, and the equivalent slab thickness over the part of the outline not covered by other
' components. Every candidate is an OverObjClass record: a plan outline, an id, top and bottom
' heights in millimetres, and a priority tag that decides how it is counted (3 girder, 4 slab or
' slab hole, 5 accumulated into tytgVol, 0 ignored). GetLevelAreaGraphy builds these records from
' the crossing slabs and from collections passed in, and uses GetHoleObj for each slab's holes.
' GetGirderVolumeBoardAreaByEntity then groups the records by elevation, keeps the ones that
' overlap the girder, adds up slab volume and covered area, and subtracts the hole contributions.
' The code reads the shared curEle, CurGraphy and PubModule document, and converts between Revit
' feet and millimetres with the factor 304.8.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.btFy13pd5uf4WC4h18
Imports System.Windows.Threading
Imports System.Collections.ObjectModel
Imports CPTCalc.ShaftMergerModeler
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
#Region "墙体"
#Region "梁截面计算-用于面积计算"
    ''' <summary>
    ''' Packs one girder into a priority-3 record: plan outline from ConstructGirderAreaObj,
    ''' absolute top and bottom heights, and its element id. The record is appended to girderParam,
    ''' which is created when the caller passes Nothing.
    ''' </summary>
    Private Sub GetCrossGirderParam(girder As Element, ByRef girderParam As Collection)
        If girderParam Is Nothing Then
            girderParam = New Collection
        End If '将梁转化为CadLib.GraphicsBlock
        Dim newArea As GraphicsBlock = ConstructGirderAreaObj(girder)
        '获取梁的顶部高程
        Dim upHeight As Double = 0.0
        Dim downHeight As Double = 0.0 '用于获取梁的底部高程
        ' The bottom height comes before the top height in this argument list, so the two ByRef
        ' variables must stay in this order.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, downHeight, upHeight) '计算梁的顶部和底部
        Dim oveObj As New CptLib.OverObjClass
        oveObj.obj = newArea
        oveObj.id = girder.Id.IntegerValue
        ' Priority 3 is neither 4 nor 5, so in GetGirderVolumeBoardAreaByEntity such a record only
        ' adds its outline area to reallyArea.
        oveObj.priority = 3
        oveObj.upHeight = upHeight
        oveObj.downHeight = downHeight '将梁添加
        girderParam.Add(oveObj)
    End Sub
    ''' <summary>
    ''' Returns the slab volume on the girder and sets boardPly to that volume divided by the girder
    ''' area left after covered regions are removed. tytgVol is increased, not reset, by priority-5
    ''' overlaps. Every id touched is recorded in col3DCheckId, which must already exist because
    ''' Contains is called on it. A girder without an outline returns 0 and leaves both ByRef
    ''' outputs untouched.
    ''' </summary>
    Private Function GetGirderVolumeBoardAreaByEntity(ByVal girderinfo As GirderCalcInfo, ByVal colCrossFloor As Collection, colTYTGParam As Collection, poleWallGirderParam As Collection, ByRef boardPly As Double, ByRef tytgVol As Double, ByRef col3DCheckId As Collection) As Double
        '计算落在底部梁容积率
        If girderinfo.areaObj Is Nothing Then Return 0
        ' Reset here so that a girder without a remaining free area reports 0 instead of a value
        ' from an earlier call.
        boardPly = 0
        Dim boardVol As Double = 0 '板体积
        Dim girderUpHeight As Double = girderinfo.upHeight
        Dim girderDownHeight As Double = girderinfo.downHeight
        '1.求出梁上突出的物体
        Dim girderArea As Double = girderinfo.areaObj.CalcArea() '梁面积
        Dim reallyArea As Double = 0
        Dim aboutAreaId As New Collection

        Dim aboutBeamOverArea_Level As New Collection
        '方法1从最近的高程开始算起
        Dim aboutBeamOverArea_Level1 As Collection = Nothing

        ' Besides returning slabs, priority-5 records and column, wall and girder records, this
        ' call fills aboutBeamOverArea_Level1 with the slab hole records used in the second pass.
        Dim aboutBeamOverArea_LevelList As Collection = GetLevelAreaGraphy(girderinfo, poleWallGirderParam, colCrossFloor, colTYTGParam, aboutBeamOverArea_Level1)
        Dim tmCollection As Collection = OrderAreaGraphysByElevation1(aboutBeamOverArea_LevelList)
        Dim areaOverObj As CptLib.OverObjClass
        If tmCollection IsNot Nothing AndAlso tmCollection.Count > 0 Then
            ' The girder's heights are rounded to Integer with CInt, for example 2999.5 becomes
            ' 3000, so overlap tests against this record use whole millimetres.
            areaOverObj = New CptLib.OverObjClass()
            areaOverObj.obj = girderinfo.areaObj
            areaOverObj.upHeight = CInt(girderUpHeight)
            areaOverObj.downHeight = CInt(girderDownHeight)
            areaOverObj.id = curEle.Id.IntegerValue

            For Each tmpC As Microsoft.VisualBasic.Collection In tmCollection
                If tmpC.Count = 0 Then
                    Continue For
                End If
                Dim aboutOverObjs As Collection = Nothing
                ' aboutOverObjs receives the members of this elevation group that
                ' GetOverObjWithoutRepeat pairs with the girder record; an empty or missing result
                ' skips the group.
                GetOverObjWithoutRepeat(areaOverObj, tmpC, aboutOverObjs)
                If aboutOverObjs Is Nothing OrElse aboutOverObjs.Count <= 0 Then
                    Continue For
                End If

                For iBoardGraphy1 As Integer = 1 To aboutOverObjs.Count
                    Dim aboutOverObj As CptLib.OverObjClass = aboutOverObjs.Item(iBoardGraphy1)
                    ' Records with id 0 or priority 0 contribute nothing to volume, area or the 3D
                    ' check list.
                    If IsDBNull(aboutOverObj.id) OrElse aboutOverObj.id = 0 OrElse aboutOverObj.priority = 0 Then
                        Continue For
                    End If
                    If aboutOverObj.priority = 4 Then
                        Dim isCross As Integer = 0
                        If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, aboutOverObj.upHeight, aboutOverObj.downHeight, isCross) Then
                            '添加有实体的板体积
                            Dim tmBeiShu As Double = 0
                            ' An overlap above 1000 is replaced by the slab type thickness when
                            ' that is smaller, for example an overlap of 1500 on a 200 mm slab
                            ' counts as 200.
                            If isCross > 1000 Then
                                tmBeiShu = MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(aboutOverObj.id)))
                                If isCross > tmBeiShu Then
                                    isCross = CType(tmBeiShu, Integer)
                                End If
                            End If
                            ' Slab volume grows by outline area times overlap, so a slab area of 2
                            ' with an overlap of 120 adds 240.
                            boardVol += aboutOverObj.obj.CalcArea() * isCross
                            If col3DCheckId.Contains(aboutOverObj.id.ToString()) = False Then
                                col3DCheckId.Add(aboutOverObj.id, aboutOverObj.id.ToString)
                            End If
                        End If
                    Else
                        If aboutOverObj.priority = 5 Then
                            '通用输出构件
                            Dim icrossThickness As Integer = 0
                            ' A priority-5 record whose height band misses the girder is skipped
                            ' entirely, so it also adds nothing to reallyArea.
                            If BaseGraphy.IsCross(CInt(girderUpHeight), CInt(girderDownHeight), aboutOverObj.upHeight, aboutOverObj.downHeight, icrossThickness) = False Then
                                Continue For
                            End If
                            tytgVol += aboutOverObj.obj.CalcArea() * icrossThickness
                        End If
                        ' Each id's area is added to reallyArea only once, even if it appears in
                        ' several elevation groups.
                        If Not aboutAreaId.Contains(aboutOverObj.id) Then
                            reallyArea += aboutOverObj.obj.CalcArea()
                            aboutAreaId.Add(aboutOverObj.id, CType(aboutOverObj.id, String))
                        End If
                        If col3DCheckId.Contains(aboutOverObj.id) = False Then
                            col3DCheckId.Add(aboutOverObj.id, aboutOverObj.id.ToString)
                        End If
                    End If
                Next
            Next
        End If
        '方法1至此------------------------------------------------------------------------------------------------------------------------
        '用来考虑结构板的洞口
        Dim currLevelDools As Collection = OrderAreaGraphysByElevation(aboutBeamOverArea_Level1)
        ' Second pass over the slab hole records, which carry their slab's id, heights and
        ' priority 4 but the hole outline.
        If currLevelDools IsNot Nothing AndAlso currLevelDools.Count > 0 Then
            Dim dooeOverObj As CptLib.OverObjClass
            dooeOverObj = New CptLib.OverObjClass()
            dooeOverObj.obj = girderinfo.areaObj
            dooeOverObj.upHeight = CInt(girderUpHeight)
            dooeOverObj.downHeight = CInt(girderDownHeight)
            dooeOverObj.id = curEle.Id.IntegerValue
            For Each currLevelColl As Collection In currLevelDools
                If currLevelColl.Count = 0 Then
                    Continue For
                End If
                Dim aboutOverObjs As Collection = Nothing
                GetOverObjWithoutRepeat(dooeOverObj, currLevelColl, aboutOverObjs)
                If aboutOverObjs Is Nothing OrElse aboutOverObjs.Count <= 0 Then
                    Continue For
                End If
                For iBoardGraphy1 As Integer = 1 To aboutOverObjs.Count
                    Dim aboutOverObj As CptLib.OverObjClass = aboutOverObjs.Item(iBoardGraphy1)
                    ' A hole with id 0 has no element to classify and is skipped.
                    If IsDBNull(aboutOverObj.id) OrElse aboutOverObj.id = 0 Then
                        Continue For '不存在的ID
                    End If
                    Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(aboutOverObj.id))
                    ' Holes whose element yields no component class name are ignored.
                    Dim typeCname As String = MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    If typeCname = "" Then
                        Continue For
                    End If
                    ' For this class name the hole's volume is taken back out of boardVol instead
                    ' of adjusting the area.
                    If typeCname = kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then
                        Dim icrossThickness As Integer = 0, _
                        aboutHoleUp As Integer = aboutOverObj.upHeight, _
                        aboutHoleDown As Integer = aboutOverObj.downHeight
                        If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, aboutOverObj.upHeight, aboutOverObj.downHeight, icrossThickness) Then
                            ' When the stored height span exceeds 1000 the crossing value is
                            ' replaced by the slab type thickness, mirroring the cap used when the
                            ' slab volume was added.
                            If Math.Abs(aboutHoleUp - aboutHoleDown) > 1000 Then
                                icrossThickness = CInt(MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(aboutOverObj.id))))
                            End If
                            boardVol -= aboutOverObj.obj.CalcArea() * icrossThickness
                        End If
                        Continue For
                    End If
                    ' Because hole records reuse the slab id, only the first hole that reaches
                    ' this point for a given slab lowers reallyArea.
                    If Not aboutBeamOverArea_Level.Contains(aboutOverObj.id) Then
                        reallyArea -= aboutOverObj.obj.CalcArea()
                        aboutBeamOverArea_Level.Add(aboutOverObj.id, CType(aboutOverObj.id, String))
                    End If
                Next
            Next
        End If
        '如果结构这边的面积比板面积区域要小，不考虑
        Dim subArea As Double = girderArea - reallyArea
        ' With no free area left, boardPly keeps its reset value of 0, for example girderArea 10,
        ' reallyArea 2 and boardVol 640 give boardPly 80.
        If subArea > 0 Then
            boardPly = boardVol / subArea
        End If
        Return boardVol
    End Function
    ''' <summary>
    ''' 收集与梁高度段相交且与梁轮廓重叠的板轮廓（Priority = 4）及其洞口，
    ''' 并加入通用输出构件与柱墙梁的图形
    ''' </summary>
    Private Function GetLevelAreaGraphy(ByVal girderinfo As GirderCalcInfo, poleWallGirderAreaParam As Collection, ByVal colCrossFloor As Collection, colTYTGParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        ' Result list holding priority-4 slab outlines first, then the passed-in priority-5 and
        ' column, wall and girder records.
        Dim colWallTurlsLevelGraphy As New Collection 'floor，roof 的图形 Priority = 4 
        ' When both slab and priority-5 inputs are empty, the method returns at once.
        ' colFloorHoleLevelGraphy keeps the caller's value and poleWallGirderAreaParam is not
        ' added.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) Then
            Return colWallTurlsLevelGraphy
        End If
        ' Hole records for all accepted slabs accumulate here and go back to the caller through
        ' the ByRef parameter.
        colFloorHoleLevelGraphy = New Collection '楼板洞口图形
        Dim girderUpHeight As Double = girderinfo.upHeight '梁的顶部高度
        Dim girderDownHeight As Double = girderinfo.downHeight '梁的底部高度
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Element In colCrossFloor
                ' Family instances keep a factor of 1.0; for other elements the factor comes from
                ' GetBoardXS.
                Dim boardxs As Double = 1.0
                If Not TypeOf elem Is FamilyInstance Then
                    boardxs = BoardClass.GetBoardXS(elem.Document, PubModule.m_app, elem) '获取板的系数
                End If
                ' When the girder's own factor differs from 1.0, slabs with a factor of 1.0 are
                ' not considered.
                If Math.Abs(girderinfo.xs - 1.0) > 0.0001 AndAlso Math.Abs(boardxs - 1.0) < 0.0001 Then
                    Continue For
                End If
                Dim elemUpHeight As Integer = 0, elemDownHeight As Integer = 0, ocurve As PlanarFace = Nothing '用于非常规板的相交计算
                ' A factor of 1.0 uses the element's stored absolute heights; any other factor
                ' derives the heights from the bottom face and the factor.
                If Math.Abs(boardxs - 1.0) < 0.0001 Then
                    '不是板,拿到的是实际高度,没有进行过系数计算---是实体
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, elem, elemUpHeight, elemDownHeight) '可能是一个结构板，也可能是一个斜坡
                Else
                    '是板,是一个自定义板
                    If Intersect.IsSolidIntersect(curEle, elem) = False Then
                        Continue For
                    End If
                    ocurve = Nothing
                    ' Floors, ceilings and footprint or extrusion roofs take their bottom face
                    ' from the host object; other elements go through GetBottomCurveArray, and a
                    ' missing face skips the element.
                    If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
                        ocurve = CalcGeometry3D.GetHostObjectBottomFace(elem)  '引入新的方法获取平面
                    Else
                        CalcGeometry3D.GetBottomCurveArray(elem.Document, CPTCalc.PubModule.m_app, elem, , ocurve)
                    End If
                    If ocurve Is Nothing Then
                        Continue For
                    End If
                    Dim pntBeg As CadLib.PointDouble, pntEnd As CadLib.PointDouble
                    CurGraphy.GetBegEndPoint(pntBeg, pntEnd)
                    Dim boardThickness As Double = MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, elem)
                    ' The midpoint of CurGraphy's begin and end points is converted from
                    ' millimetres to feet to match Revit's model coordinates.
                    Dim calCenterX As Double = (pntBeg.X + pntEnd.X) / 2.0 / 304.8, calCenterY As Double = (pntBeg.Y + pntEnd.Y) / 2.0 / 304.8 '计算中心点位置 
                    ' Solves the bottom plane for Z at that midpoint, so a sloped slab is measured
                    ' where it meets the current graphic; for a flat face with origin Z 10 ft this
                    ' gives 3048 mm.
                    elemDownHeight = (ocurve.Origin.Z - (ocurve.FaceNormal.X * (calCenterX - ocurve.Origin.X) _
                                + ocurve.FaceNormal.Y * (calCenterY - ocurve.Origin.Y)) _
                                   / ocurve.FaceNormal.Z) * 304.8 '对于可能是倾斜的板，要计算其高位置
                    ' Top height is the bottom plus type thickness scaled by the factor, so a 200
                    ' mm slab with a factor of 0.5 at 3048 gives 3148.
                    elemUpHeight = CType(elemDownHeight + boardThickness * boardxs, Integer)
                End If
                Dim crossThickness As Integer = 0
                ' Slabs whose height band does not overlap the girder's band are dropped before
                ' any plan test.
                If Not BaseGraphy.IsCross(girderUpHeight, girderDownHeight, elemUpHeight, elemDownHeight, crossThickness) Then
                    Continue For
                End If
                '获取板的图形轮廓
                Dim aboutLevelGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                ' The slab also needs a bottom outline that IsOverGraphy1 finds overlapping the
                ' girder outline.
                If aboutLevelGraphy Is Nothing OrElse
                    GraphicsMathLib.OverlayClass.IsOverGraphy1(girderinfo.areaObj, aboutLevelGraphy) = False Then
                    Continue For
                End If
                '构造
                Dim floorOverObj As CptLib.OverObjClass
                floorOverObj = New CptLib.OverObjClass()
                floorOverObj.obj = aboutLevelGraphy
                floorOverObj.upHeight = elemUpHeight
                floorOverObj.downHeight = elemDownHeight
                floorOverObj.id = elem.Id.IntegerValue
                floorOverObj.priority = 4
                colWallTurlsLevelGraphy.Add(floorOverObj)
                ' Only holes whose outline overlaps the girder are kept; each is stored with the
                ' slab's heights and id.
                Dim colHoleBoard As Collection = GetHoleObj(PubModule.m_doc, PubModule.m_app, elem) '拿到实体的开洞
                If Not colHoleBoard Is Nothing AndAlso colHoleBoard.Count > 0 Then
                    For Each ioolc As GraphicsBlock In colHoleBoard
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(girderinfo.areaObj, ioolc) = False Then
                            Continue For
                        End If
                        floorOverObj = New CptLib.OverObjClass()
                        floorOverObj.obj = ioolc
                        floorOverObj.upHeight = elemUpHeight
                        floorOverObj.downHeight = elemDownHeight
                        floorOverObj.id = elem.Id.IntegerValue
                        floorOverObj.priority = 4
                        colFloorHoleLevelGraphy.Add(floorOverObj)
                    Next
                End If
            Next
        End If
        ' These records are added unchanged, with no height or outline check here; filtering
        ' happens later in GetGirderVolumeBoardAreaByEntity.
        If Not colTYTGParam Is Nothing AndAlso colTYTGParam.Count > 0 Then
            For Each elem As CptLib.OverObjClass In colTYTGParam
                colWallTurlsLevelGraphy.Add(elem)
            Next
        End If
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each elem As CptLib.OverObjClass In poleWallGirderAreaParam
                colWallTurlsLevelGraphy.Add(elem)
            Next
        End If
        Return colWallTurlsLevelGraphy
    End Function
    ''' <summary>
    ''' Converts each edge group from GetBoardEdgeColl into a GraphicsBlock with
    ''' Graphics2D.GetGraphyByObjCol and drops groups that yield no shape.
    ''' </summary>
    Public Function GetHoleObj(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As Collection
        Dim colBoardEdge As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim colHoleObj As New Collection
        If Not colBoardEdge Is Nothing Then
            For Each edge As Object In colBoardEdge
                Dim holeObj As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(edge, holeObj)
                If holeObj Is Nothing Then
                    Continue For
                End If
                colHoleObj.Add(holeObj)
            Next
        End If
        ' Returns an empty collection, never Nothing, when the element has no edges or none
        ' convert.
        Return colHoleObj
    End Function
#End Region
#End Region
End Class
