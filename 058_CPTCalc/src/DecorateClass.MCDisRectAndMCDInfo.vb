' Measures how doors, windows and openings cut into a wall in a Revit model, and produces the
' numbers and formula text used in the calculation. MCDisRect turns one insert's boundary into
' closed loops and sums their 2D area and length. GetSideFace1 cuts the current element's solid
' with a vertical plane and returns the vertical face left on that plane. GetSubMCDArea walks
' colMCD, keeps inserts whose host lies over the given wall, and writes text terms for their side,
' top and bottom faces and their edge lengths on the wall face. These methods share m_doc, m_app,
' curEle, colMCD and colWall with the rest of the partial class, and the nested classes at the end
' are plain field holders.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns True when at least one 2D block yields an area. area is reset to zero and then
    ''' summed over the blocks, but len is only added to, so a caller that wants this element's
    ''' length alone must zero it first. curveArrArr is replaced with a new array holding the loops
    ''' that were measured.
    ''' </summary>
    Private Function MCDisRect(ByVal mcdElem As Element, ByVal wallElem As Element, ByRef area As Double, ByRef len As Double, Optional ByRef curveArrArr As CurveArrArray = Nothing) As Boolean
        Dim colLineArc As Collection = Nothing
        ' An opening hosted by a wall gets its boundary from the wall width. Every other case,
        ' including an opening on a non-wall host, goes through the generic line and arc
        ' extraction.
        If TypeOf mcdElem Is Opening Then
            If TypeOf wallElem Is Wall Then
                colLineArc = CalcGeometry3D.GetOpeningBoundary(mcdElem, DirectCast(wallElem, Wall).Width)
            Else
                colLineArc = CalcGeometry3D.GetAppointLineArc(m_app, mcdElem, True)
            End If
        Else
            colLineArc = CalcGeometry3D.GetAppointLineArc(m_app, mcdElem, True)
        End If
        ' Curves are filtered against the wall before the closed curve is sought, so only edges
        ' that FilterLineArc keeps can form the loop.
        CalcGeometry3D.FilterLineArc(colLineArc, wallElem)
        Dim colDWclosedCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(colLineArc)
        curveArrArr = New CurveArrArray
        '三点定圆弧 等 不是封闭的边框的包括在内
        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
            ' This branch runs when no edges are left. Only a curtain wall can still contribute
            ' here: each curtain cell's loops are copied in, and a cell whose CurveLoops throws is
            ' skipped so the other cells are still collected.
            If TypeOf mcdElem Is Wall Then
                If DirectCast(m_doc.GetElement(mcdElem.GetTypeId), WallType).Kind = WallKind.Curtain Then
                    Dim listCurtainCells As List(Of CurtainCell) = DirectCast(mcdElem, Wall).CurtainGrid.GetCurtainCells
                    If listCurtainCells IsNot Nothing AndAlso listCurtainCells.Count > 0 Then '完全包含在幕墙内可能出现
                        For Each cell In listCurtainCells
                            Try
                                For Each cArr As CurveArray In cell.CurveLoops
                                    curveArrArr.Append(cArr)
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            End If
        Else
            ' Otherwise the closed curve, if there is one, becomes a single loop in curveArrArr.
            If colDWclosedCurve IsNot Nothing AndAlso colDWclosedCurve.Count > 0 Then
                Dim cArr As New CurveArray
                For Each cv As Curve In colDWclosedCurve
                    cArr.Append(cv)
                Next
                curveArrArr.Append(cArr)
            End If
        End If
        area = 0
        ' Each loop becomes one 2D block. If there are no blocks the method returns False, with
        ' area already zeroed and len unchanged.
        Dim lstGraphyBlock As List(Of GraphicsBlock) = CalcGeometry3D.Transform3DTo2DGraphy2(curveArrArr)
        If lstGraphyBlock Is Nothing OrElse lstGraphyBlock.Count = 0 Then Return False
        Dim mainArea As Double = 0
        Dim width As Double = 0
        Dim height As Double = 0
        Dim succeedGetArea As Boolean = False
        For Each pl As GraphicsBlock In lstGraphyBlock  '一个曲线箍成的生成一个 
            If pl Is Nothing Then Continue For
            ' len takes every non-null block's length even when that block's area fails, and one
            ' successful CalcArea is enough for a True result.
            If BaseGraphy.CalcArea(pl, width, height, mainArea) Then succeedGetArea = True
            len += pl.CalcLen
            area += mainArea
        Next
        Return succeedGetArea
    End Function

    ''' <summary>
    ''' Cuts curEle, the class field, not a parameter. Returns Nothing when the element has no solid
    ''' or no curve location. For a curved location the whole solid goes to decSolid and the
    ''' exterior side face is returned without cutting. For a straight wall, a vertical plane keeps
    ''' one half of the solid in decSolid, and the face lying on that plane is returned.
    ''' </summary>
    Protected Function GetSideFace1(ByVal wList As List(Of Autodesk.Revit.DB.Wall), ByRef decSolid As Solid) As Face
        Dim decSideSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If decSideSolid Is Nothing OrElse TypeOf curEle.Location Is LocationCurve = False Then Return Nothing
        Dim wallCurve As Curve = DirectCast(curEle.Location, LocationCurve).Curve
        If TypeOf wallCurve Is Line = False Then
            decSolid = decSideSolid
            '这种主要是适应 弧型墙 而加的 为了求其底面
            Return CalcGeometry3D.GetWallExteriorSideFace(curEle)
        End If
        ' The default plane passes through the midpoint of the location curve, with normal dirWall
        ' × Z, which is horizontal and perpendicular to the wall. Example: a wall from (0,0,0) to
        ' (10,0,0) gives dirWall (10,0,0), midpoint (5,0,0) and normal (0,-10,0).
        Dim ptBegin As XYZ = wallCurve.GetEndPoint(0)
        Dim dirWall As XYZ = wallCurve.GetEndPoint(1) - ptBegin
        Dim lineWall As XYZ = wallCurve.Evaluate(0.5, True)
        Dim lineWallDir As XYZ = dirWall.CrossProduct(XYZ.BasisZ)
        ' The first wall in wList whose midpoint lies more than Precision2 from curEle's midpoint
        ' replaces the default plane. The origin becomes that midpoint's foot on this wall's line,
        ' and the normal points from curEle's midpoint towards the other wall's midpoint.
        If wList IsNot Nothing AndAlso wList.Count > 0 Then
            For Each wElem As Element In wList
                If TypeOf wElem Is Wall Then
                    Dim ptCenter As XYZ = DirectCast(wElem.Location, LocationCurve).Curve.Evaluate(0.5, True) '必须是墙中线
                    ' num is the parameter of ptCenter projected onto the infinite wall line, so
                    ' it can fall outside 0 to 1. Example: dirWall (10,0,0) and ptCenter (3,4,0)
                    ' give num = 30/100 = 0.3, ptMove (3,0,0), and a direction of (-2,4,0)
                    ' measured from (5,0,0).
                    Dim num = dirWall.DotProduct(ptCenter - wallCurve.GetEndPoint(0)) / dirWall.DotProduct(dirWall) '相当于Project Length
                    Dim ptMove As XYZ = ptBegin + num * dirWall
                    Dim direction As XYZ = ptCenter - lineWall
                    If direction.GetLength > GeometryMath.Precision2 Then '不能小于两个保护层的厚度才可以 确定墙的正确方向
                        lineWall = ptMove
                        lineWallDir = direction
                        Exit For
                    End If
                End If
            Next
        End If
        Dim objPlane As Plane = RevitVersionClass.NewPlane(lineWallDir, lineWall)
        ' CutWithHalfSpace keeps the part of the solid on the side the plane normal points to. If
        ' it returns Nothing, the method returns Nothing as well.
        decSolid = BooleanOperationsUtils.CutWithHalfSpace(decSideSolid, objPlane)
        If decSolid Is Nothing Then Return Nothing
        Dim sideFace As Face = Nothing
        ' The result is the first planar face whose normal at UV (0.5,0.5) has a near-zero Z, so
        ' the face is vertical, and whose distance to the plane origin is within PRECISION. If no
        ' face matches, the result is Nothing.
        For Each faceItem As Face In decSolid.Faces
            Dim ele As New UV(0.5, 0.5)
            If TypeOf faceItem Is PlanarFace AndAlso Abs(faceItem.ComputeNormal(ele).Z) < PRECISION AndAlso Abs(CalcGeometry3D.CalcPointToFaceDistance(faceItem, lineWall)) < PRECISION Then
                sideFace = faceItem
                Exit For
            End If
        Next
        Return sideFace
    End Function
    ''' <summary>
    ''' elem is the wall being measured, and every item in colMCD is tested against it.
    ''' mcdSideFormula is overwritten, not appended to. It gains extra lines only for the groups
    ''' that produced text.
    ''' </summary>
    Private Sub GetSubMCDArea(ByVal elem As Element, ByVal isAddside As Boolean, ByVal isAddTop As Boolean, ByVal isAddBottom As Boolean, ByVal DedMcmPRECISION As Double, ByRef mcdSideFormula As String, ByRef col3DCheckId As Collection)
        Dim objPole As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
        Dim height As Double = 0
        Dim ydheight As Double = 0
        ' In the checks below, ydheight acts as the lower bound and height as the upper bound, as
        ' in bottom >= ydheight AndAlso bottom < height. Both are rounded with CTDbl first.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, height, ydheight)
        ydheight = CTDbl(ydheight)
        height = CTDbl(height)
        '长或周围长
        mcdSideFormula = CStr(vbCrLf + "以自制面的周围长计算推荐")
        Dim plyHor As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
        Dim plyVer As Double = height - ydheight
        ' The side face and its 2D frame are computed once, so every projected outline shares the
        ' coordinates of objSide.
        Dim sideFace As Face = CalcGeometry3D.GetWallSideFace(elem)
        Dim ptSide1 As Line = Nothing
        Dim dirPlaneSide As Line = Nothing
        Dim ptSide2 As Double = 0
        Dim dirPlaneSide2 As Double = 0
        Dim directionSide As String = CStr("2")
        CalcGeometry3D.GetRelativeCoordinate(sideFace, ptSide1, dirPlaneSide, ptSide2, dirPlaneSide2, directionSide)
        Dim objSide As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(sideFace, ptSide1, dirPlaneSide, directionSide, ptSide2, dirPlaneSide2)
        Dim sMCD_3D_Check As String = String.Empty
        Dim sWindow_3D_Check As String = String.Empty
        Dim sDoor_3D_Check As String = String.Empty
        Dim sMCDArea_3D_Check As String = String.Empty
        ' colMCD is a 1-based Collection, and each item is cast to Element. Only the door, IDoor,
        ' IWindow, pocket, POverDoor and opening categories are processed; other categories are
        ' skipped.
        For Index As Integer = 1 To colMCD.Count
            Dim elemTemp As Element = DirectCast(colMCD.Item(Index), Element)
            Dim elemCategory As String = RevitDBOClass.GetProperValue(elemTemp, m_doc, clsRevitDBO.PropCategories)
            Dim strTypeName As String = "洞口"
            If elemCategory = clsRevitDBO.StrDoor OrElse elemCategory = clsRevitDBO.StrIDoor OrElse elemCategory = clsRevitDBO.StrIWindow OrElse elemCategory = clsRevitDBO.StrPocket OrElse elemCategory = clsRevitDBO.StrPOverDoor OrElse elemCategory = clsRevitDBO.StrOpening Then
                '取门洞的正确宽度
                Dim strRight_MCD_Width = RevitDBOClass.GetProperValue(elemTemp.Document.GetElement(elemTemp.GetTypeId), elemTemp.Document, clsRevitDBO.Strwidth)
                Dim right_MCD_Width As Double = Nothing
                If strRight_MCD_Width IsNot Nothing Then
                    If IsNumeric(strRight_MCD_Width) Then
                        right_MCD_Width = CDbl(strRight_MCD_Width)
                    End If
                End If
                ' The opening-category branch records the edge lengths of the opening outline on
                ' the wall face into sMCDArea_3D_Check.
                If elemCategory = clsRevitDBO.StrOpening Then
                    ' The host is cast with DirectCast. An element that is neither a
                    ' FamilyInstance nor an Opening leaves hostWall as Nothing.
                    Dim hostWall As Wall = Nothing
                    If TypeOf elemTemp Is FamilyInstance Then
                        hostWall = DirectCast(DirectCast(elemTemp, FamilyInstance).Host, Wall)
                    ElseIf TypeOf elemTemp Is Opening Then
                        hostWall = DirectCast(DirectCast(elemTemp, Opening).Host, Wall)
                    End If
                    Dim objMCDLine As GraphicsBlock = BaseGraphy.GetWallMidlineObj(hostWall)
                    Dim mcdPly As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, hostWall)
                    ' The band is built around the host midline using the mean of the two values
                    ' plus DedMcmPRECISION. Example: host 200 and wall 240 give (200+240)/2 = 220,
                    ' plus the tolerance.
                    Dim objMCDArea As GraphicsBlock = BaseGraphy.GetAreaObj(objMCDLine, (mcdPly + plyHor) / 2 + DedMcmPRECISION)
                    ' Work continues only when this wall's line overlaps the host band.
                    If OverlayClass.IsLineOverAreaGraphy(objPole, objMCDArea) Then
                        Dim colLineArc As Collection = Nothing
                        ' This uses the same boundary extraction as MCDisRect. When hostWall is
                        ' Nothing, the TypeOf test fails and the generic path is taken.
                        If TypeOf elemTemp Is Opening Then
                            If TypeOf hostWall Is Wall Then
                                colLineArc = CalcGeometry3D.GetOpeningBoundary(elemTemp, hostWall.Width)
                            Else
                                colLineArc = CalcGeometry3D.GetAppointLineArc(m_app, elemTemp, True)
                            End If
                        Else
                            colLineArc = CalcGeometry3D.GetAppointLineArc(m_app, elemTemp, True)
                        End If
                        CalcGeometry3D.FilterLineArc(colLineArc, hostWall)
                        Dim colDWclosedCurve As Collection = CalcGeometry3D.GetDoorWindowCloseCurve(colLineArc)
                        Dim curveArrArr As New CurveArrArray
                        '三点定圆弧 等 不是封闭的边框的包括在内
                        If colLineArc Is Nothing OrElse colLineArc.Count = 0 Then
                            If TypeOf elemTemp Is Wall Then
                                If DirectCast(m_doc.GetElement(elemTemp.GetTypeId), WallType).Kind = WallKind.Curtain Then
                                    Dim listCurtainCells As List(Of CurtainCell) = DirectCast(elemTemp, Wall).CurtainGrid.GetCurtainCells
                                    If listCurtainCells IsNot Nothing AndAlso listCurtainCells.Count > 0 Then '完全包含在幕墙内可能出现
                                        For Each cell In listCurtainCells
                                            Try
                                                For Each cArr As CurveArray In cell.CurveLoops
                                                    curveArrArr.Append(cArr)
                                                Next
                                            Catch ex As Exception
                                            End Try
                                        Next
                                    End If
                                End If
                            End If
                        Else
                            If colDWclosedCurve IsNot Nothing AndAlso colDWclosedCurve.Count > 0 Then
                                Dim cArr As New CurveArray
                                For Each cv As Curve In colDWclosedCurve
                                    cArr.Append(cv)
                                Next
                                curveArrArr.Append(cArr)
                            End If
                        End If
                        Dim mcdAreaArr As Double = 0.0
                        Dim objRecord() As GraphicsBlock = Nothing
                        Dim J As Curve = DirectCast(elem.Location, LocationCurve).Curve
                        ' Only a wall with a straight location and at least one loop is measured,
                        ' and only the first loop is used.
                        If TypeOf J Is Line AndAlso Not curveArrArr.IsEmpty Then
                            Dim curArr1 As CurveArray = curveArrArr.Item(0)
                            ' The loop is copied twice, shifted along the side-face normal by its
                            ' distance to that face, once in each direction. The copy whose first
                            ' point lands on the face within PRECISION is projected into the
                            ' face's 2D frame.
                            Dim m1 As Double = CalcPointToFaceDistance(curArr1.Item(0).GetEndPoint(0), sideFace)
                            Dim point1 As XYZ = sideFace.ComputeNormal(New UV(0.5, 0.5)) * m1
                            Dim point2 As XYZ = point1.Negate()
                            Dim t1 As Transform = Transform.CreateTranslation(point1)
                            Dim t2 As Transform = Transform.CreateTranslation(point2)
                            Dim curArrCopy1 As New CurveArray
                            Dim curArrCopy2 As New CurveArray
                            For Each cv As Curve In curArr1
                                curArrCopy1.Append(cv.CreateTransformed(t1))
                                curArrCopy2.Append(cv.CreateTransformed(t2))
                            Next
                            Dim objRecord1 As GraphicsBlock = Nothing
                            If CalcPointToFaceDistance(curArrCopy1.Item(0).GetEndPoint(0), sideFace) < PRECISION Then
                                objRecord1 = CalcGeometry3D.Transform3DTo2DGraphy(curArrCopy1, ptSide1, dirPlaneSide, directionSide, ptSide2, dirPlaneSide2)
                            Else
                                objRecord1 = CalcGeometry3D.Transform3DTo2DGraphy(curArrCopy2, ptSide1, dirPlaneSide, directionSide, ptSide2, dirPlaneSide2)
                            End If
                            If objRecord1 IsNot Nothing Then
                                ' GetNotOverObj1Line compares the projected outline with objSide
                                ' and fills objRecord. The lengths of its blocks are summed, so
                                ' mcdAreaArr holds a length. Example: blocks of 1200 and 900 give
                                ' 2100, which is written as CTDbl(2.1) followed by a space.
                                OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, objRecord1, objSide, objRecord)
                                If objRecord IsNot Nothing Then
                                    For Each gb As GraphicsBlock In objRecord
                                        mcdAreaArr += gb.CalcLen
                                    Next
                                    If mcdAreaArr > 0 Then
                                        sMCDArea_3D_Check = sMCDArea_3D_Check & CTDbl(mcdAreaArr / 1000) & " "
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' The door and window branch builds the insert's location line and finds its
                    ' host. For element kinds other than FamilyInstance and Opening, the host is
                    ' searched in colWall through FindInserts, comparing ids by IntegerValue, and
                    ' both loops stop at the first match.
                    Dim objMcdLine As GraphicsBlock = Nothing
                    Dim mcdHost As Element = Nothing
                    If TypeOf elemTemp Is FamilyInstance Then
                        objMcdLine = BaseGraphy.ConstructDoorWindowLocation(m_doc, elemTemp)
                        mcdHost = DirectCast(elemTemp, FamilyInstance).Host
                    ElseIf TypeOf elemTemp Is Opening Then
                        objMcdLine = BaseGraphy.ConstructHoleLocation(m_doc, elemTemp)
                        mcdHost = DirectCast(elemTemp, Opening).Host
                    Else
                        objMcdLine = Graphics2D.GetLocationGraphy(m_doc, m_app, elemTemp)
                        For Each wallItem As Wall In colWall
                            For Each Id As ElementId In DirectCast(wallItem, HostObject).FindInserts(True, True, True, True)
                                If elemTemp.Id.IntegerValue = Id.IntegerValue Then
                                    mcdHost = wallItem
                                    Exit For
                                End If
                            Next
                            If mcdHost IsNot Nothing Then Exit For '添加跳转此面判断 
                        Next
                    End If
                    If mcdHost IsNot Nothing Then
                        Dim objHostMidLine As GraphicsBlock = BaseGraphy.GetWallMidlineObj(mcdHost)
                        Dim mcdPly As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, mcdHost)
                        Dim objMCDArea As GraphicsBlock = BaseGraphy.GetAreaObj(objHostMidLine, (mcdPly + plyHor) / 2 + DedMcmPRECISION)
                        ' Three things are required: the host midline must be parallel to this
                        ' wall's line, the wall line must lie over the host band, and a location
                        ' line must exist.
                        If LayerObjectClass.IsParallelObj(objHostMidLine, objPole) AndAlso OverlayClass.IsLineOverAreaGraphy(objPole, objMCDArea) AndAlso objMcdLine IsNot Nothing Then
                            ' v is the part of the shifted location line that this wall's line
                            ' shares. Its length is the width written into the bottom and top
                            ' terms.
                            Dim mcdLineEdged As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, elem, objMcdLine)
                            Dim v As GraphicsBlock = Nothing
                            v = GetCrossPartObj(mcdLineEdged, objPole)
                            If v IsNot Nothing AndAlso v.CalcLen > 0 Then
                                Dim hetght As Double = Nothing
                                Dim top As Double = Nothing
                                Dim bottom As Double = Nothing
                                Dim PoleLen As Double = v.CalcLen
                                ' GetMCDWH fills bottom, then GetMCDRealUDHeight sets top and
                                ' bottom again, so the later values are the ones used.
                                MemoryProperDataClass.GetMCDWH(m_doc, elemTemp, 0, bottom)
                                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elemTemp, top, bottom)
                                Dim crossCtdwnHeight = Nothing
                                ' Terms are built only when IsCross returns True for the wall's
                                ' two heights and the insert's top and bottom. crossCtdwnHeight
                                ' feeds the side term.
                                If BaseGraphy.IsCross(height, ydheight, top, bottom, crossCtdwnHeight) Then
                                    Dim UpgirderHigh = CTDbl((bottom - height))
                                    Dim downgirderHigh = CTDbl((top - height))
                                    Dim ChuangAddtext As String = ""
                                    ' Each term ends with a "+", and the last "+" is cut off
                                    ' before the text is stored. Example: with only bottom and top
                                    ' enabled, ydheight 0, height 3000, bottom 900, top 2100 and v
                                    ' 1500 long, the text is 加底面, CTDbl(1.5), M+, then 加顶面,
                                    ' CTDbl(1.5), M, with the final plus removed.
                                    If isAddside Then '加侧面
                                        ChuangAddtext += "加侧面" + CStr(CTDbl(crossCtdwnHeight / 1000)) + "*M+"
                                    End If

                                    ' A bottom or top term is added only when that edge lies in
                                    ' the range [ydheight, height).
                                    If isAddBottom AndAlso bottom >= ydheight AndAlso bottom < height Then
                                        ChuangAddtext += "加底面" + CStr(CTDbl(v.CalcLen / 1000)) + "M+"
                                    End If


                                    If isAddTop AndAlso top >= ydheight AndAlso top < height Then
                                        ChuangAddtext += "加顶面" + CStr(CTDbl(v.CalcLen / 1000)) + "M+"
                                    End If

                                    If ChuangAddtext.Length > 0 Then
                                        ' Door text goes to sDoor_3D_Check, IDoor text to
                                        ' sWindow_3D_Check and IWindow text to sMCD_3D_Check. Text
                                        ' built for pocket and POverDoor inserts is discarded.
                                        If elemCategory = clsRevitDBO.StrDoor Then
                                            sDoor_3D_Check = sDoor_3D_Check + "门宽:" + ChuangAddtext.Substring(0, ChuangAddtext.Length - 1) + ";"
                                        ElseIf elemCategory = clsRevitDBO.StrIDoor Then
                                            sWindow_3D_Check = sWindow_3D_Check + "洞宽:" + ChuangAddtext.Substring(0, ChuangAddtext.Length - 1) + ";"
                                        ElseIf elemCategory = clsRevitDBO.StrIWindow Then
                                            sMCD_3D_Check = sMCD_3D_Check + "窗宽:" + ChuangAddtext.Substring(0, ChuangAddtext.Length - 1) + ";"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The groups are appended in a fixed order, each on its own line: IDoor, then door, then
        ' IWindow, then the opening edge lengths with their trailing space removed.
        If sWindow_3D_Check.Length > 0 Then
            mcdSideFormula = mcdSideFormula + CStr(vbCrLf + sWindow_3D_Check + " +")
        End If
        If sDoor_3D_Check.Length > 0 Then
            mcdSideFormula = mcdSideFormula + CStr(vbCrLf + sDoor_3D_Check + "+")
        End If
        If sMCD_3D_Check.Length > 0 Then
            mcdSideFormula = mcdSideFormula + CStr(vbCrLf + sMCD_3D_Check + "+")
        End If
        If sMCDArea_3D_Check.Length > 0 Then
            mcdSideFormula = mcdSideFormula + CStr(vbCrLf + "门洞面积:" + sMCDArea_3D_Check.Substring(0, sMCDArea_3D_Check.Length - 1) + " +")
        End If

    End Sub

    ''' <summary>
    ''' A plain holder with public fields and no behaviour. Each field starts at its type's default,
    ''' zero or Nothing, until a caller sets it.
    ''' </summary>
    Private Class LDMQJParam
        Public height As Double
        Public len As Double
        Public mcdLen As Double
        Public mcdArea As Double
        Public mcdSideFormula As String '用来标注墙洞面积的公式
        Public mcdSideArea As Double '墙洞在外侧面上的面积
        Public columnSideLen As Double '用来计算柱侧面的长度
        Public colPole3DCheckId As Collection '存储3维算量柱ID的collection
        Public colMCD3DCheckId As Collection '存储3维算量门洞ID的collection
        Public elem As Element
    End Class

    ''' <summary>
    ''' A public-field holder whose commented fields split a value by face and by its crossing with
    ''' poles. Nothing in the class computes those values.
    ''' </summary>
    Private Class griderParam1
        Public len As Double '长度
        Public poleLen As Double '独立柱
        Public bigger As Double
        Public relater As Double
        Public height As Double
        Public DArea As Double
        Public griderxs As Double
        Public boardPly As Double
        Public name As String
        Public crossArea As Double
        Public strFormula As String
        Public griderCalcObj As GraphicsBlock
        Public id As Integer  '用于过滤重复梁的id 20110310
        Public Ply As Double
        Public ruleRelater As Double '用于按照新规则计算梁面积时的相关数据
        Public bottomArea As Double '用于按照新规则计算梁面积时梁底面的面积
        Public poleArea As Double '梁和柱相交的面积
        Public BottompoleArea As Double '梁底和柱相交的面积
        Public girderArea As Double '梁侧面的面积
        Public upHeight As Double '梁顶离地面的高度
        Public downHeight As Double '梁底离地面的高度
    End Class

    ''' <summary>
    ''' Holds one insert's height data and a kind flag. Because isWindowOrDoor is a String, the
    ''' values it may take are set by callers.
    ''' </summary>
    Private Class MCDInfo
        Public ctdownHeight As Double '与墙的洞的底部高度
        Public width As Double '洞口的宽度
        Public height As Double '门窗的高度
        Public isWindowOrDoor As String '是否是窗，门标志
        Public Id As Integer
    End Class

    ''' <summary>
    ''' Holds one Collection per kind of intersecting element. Each starts as Nothing, so a caller
    ''' must create a collection before adding to it.
    ''' </summary>
    Private Class decInterElem
        Public colInterZm As Collection
        Public ColInterPole As Collection
        Public ColInterTWall As Collection
        Public ColInterBoard As Collection
        Public ColInterMcd As Collection
        Public ColInterGirder As Collection
        Public ColInterQQ As Collection
        Public ColInterTJX As Collection
        Public ColInterStair As Collection '楼梯（平台）
        Public ColInterStep As Collection '踏步
        Public ColInterRampway As Collection '坡道
        Public ColInterYD As Collection
        Public ColInterTYTG As Collection
        Public ColInterYX As Collection
        Public ColInterYP As Collection
        Public ColInterCT As Collection
        Public ColInterGL As Collection
        Public ColInterFl As Collection

        Public ColInterKTB As Collection
        Public ColInterLB As Collection
        Public ColInterQWall As Collection
    End Class

    Partial Private Class decSubAreaInfo
        ''' <summary>
        ''' Area totals whose names pair with the collections in decInterElem, such as
        ''' InterTWallArea with ColInterTWall. All of them start at zero.
        ''' </summary>
        Public InterZmArea As Double
        Public InterPoleArea As Double
        Public InterBoardArea As Double
        Public InterMcdArea As Double
        Public InterGirderArea As Double
        Public InterQQArea As Double
        Public InterTJXArea As Double
        Public InterStairArea As Double '楼梯
        Public InterStepArea As Double '踏步
        Public InterRampwayArea As Double '坡道
        Public InterYDArea As Double
        Public InterTYTGArea As Double
        Public InterYXArea As Double
        Public InterYPArea As Double
        Public InterCTArea As Double
        Public InterGLArea As Double
        Public InterKTBArea As Double
        Public InterTWallArea As Double
        Public InterFlArea As Double
        Public InterLBArea As Double
        Public InterQWallArea As Double
    End Class
End Class
