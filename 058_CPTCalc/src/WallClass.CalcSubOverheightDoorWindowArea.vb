' Finds the door, window, opening and wall elements that overlap a given height band of a wall,
' and totals two figures for them: the deducted area and a formwork figure, which is edge length
' times the wall thickness. It adds an element only when it is larger than the given threshold.
' Each element's vertical extent is checked against the band first. Rectangular elements then use
' width times overlap height. Other shapes are projected onto the wall face in 2D and overlaid
' with it. The Ids of the counted elements are added to a shared collection, so later checks can
' find them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Imports CADLib

Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Electrical


Imports ElevationLib.MemoryProperDataClass
Imports System.Math
Imports Autodesk.Revit

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' 计算大于高度设定的门窗面积 高度扣减面积 修改新增模板
    ''' </summary>
    ''' <param name="curWallUpheight"></param>
    ''' <param name="curWallDownheight"></param>
    ''' <param name="colCrossMCD"></param>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="wall"></param>
    ''' <param name="condition"></param>
    ''' <param name="doorWindowArea"></param>
    ''' <param name="doorWindowTempletArea"></param>
    Private Sub CalcSubOverheightDoorWindowArea(curWallUpheight As Double,
                                            curWallDownheight As Double,
                                            colCrossMCD As Collection,
                                            doc As Document,
                                            app As ApplicationServices.Application,
                                            wall As Element,
                                            condition As Double,
                                            ByRef doorWindowArea As Double,
                                            ByRef doorWindowTempletArea As Double,
                                            ByRef col3DCheckId As Collection)
        ' Both ByRef totals are reset first, so a Nothing or empty collection returns zero for
        ' each rather than the caller's old values.
        doorWindowArea = 0
        doorWindowTempletArea = 0
        If Not colCrossMCD Is Nothing Then
            ' col3DCheckId is left untouched on this early return.
            If colCrossMCD.Count = 0 Then Return
            '计算壁厚
            Dim wallPly As Integer = CInt(GetWallPlyByType(m_doc, wall))
            Dim lpWallGraphics As CADLib.GraphicsBlock = GetComponentLineGraphy(doc, app, wall)

            ' colCrossMCD is a VB Collection, so it is indexed from 1 to Count, and its items are
            ' reached late-bound.
            For i As Integer = 1 To colCrossMCD.Count
                Dim dUpHeight As Double = 0
                Dim dDownHeight As Double = 0

                ' This fills dUpHeight and dDownHeight with the element's actual top and bottom
                ' elevations, which the overlap test below compares against the band.
                Call GetMCDRealUDHeight(doc, colCrossMCD(i), dUpHeight, dDownHeight)
                Dim dblIntersectHeight As Integer = 0
                ' All four heights are rounded to integers by CInt before the test, and the shared
                ' height comes back as an Integer. For example, a band of 0–3000 and an element
                ' spanning 900–2400 yield an overlap of 1500.
                If IsCross(CInt(curWallUpheight), CInt(curWallDownheight), CInt(dUpHeight), CInt(dDownHeight), dblIntersectHeight) Then
                    Dim host As Element = Nothing
                    ' Only family instances and openings have a host read here. Any other element
                    ' goes on only if it is a Wall.
                    If TypeOf colCrossMCD(i) Is FamilyInstance Then
                        host = CType(colCrossMCD(i), FamilyInstance).Host
                    ElseIf TypeOf colCrossMCD(i) Is Opening Then
                        host = CType(colCrossMCD(i), Opening).Host
                    End If
                    '常规模型
                    If Not host Is Nothing OrElse TypeOf (colCrossMCD(i)) Is Wall Then
                        Dim component As Element = colCrossMCD(i)
                        Dim compGraphics As CADLib.GraphicsBlock = Nothing
                        '构建门窗二维立面图
                        If TypeOf (colCrossMCD(i)) Is Wall Then
                            compGraphics = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD(i))
                        ElseIf TypeOf (colCrossMCD(i)) Is Opening Then
                            compGraphics = BaseGraphy.ConstructHoleLocation(doc, colCrossMCD(i))
                        Else
                            compGraphics = BaseGraphy.ConstructDoorWindowLocation(doc, colCrossMCD(i))
                        End If

                        If Not compGraphics Is Nothing Then
                            Dim compCatID As Integer = component.Category.Id.IntegerValue
                            Dim width As Double = 0
                            Dim height As Double = 0
                            ' The width and height from here serve the rectangular path and the
                            ' threshold test, and are not clipped to the band.
                            GetMCDWH(doc, component, width, height)
                            Dim secondHostWidth As Double = 0
                            Dim secondHostHeight As Double = 0
                            Dim lstMCDFace As CurveArrArray = Nothing
                            ' This reports whether the element's outline is rectangular. It also
                            ' returns the element's face loops, which the non-rectangular path
                            ' projects.
                            Dim bIsRect As Boolean = MCDisRect(colCrossMCD(i), wall, secondHostWidth, secondHostHeight, lstMCDFace)
                            Dim dblArea As Double = 0
                            Dim dblLen As Double = 0
                            ' The non-rectangular path computes dblArea and dblLen. On the
                            ' rectangular path both stay 0.
                            If Not bIsRect Then
                                '非直线的一定为洞口
                                '门窗倾斜的情况
                                Dim ca As CurveArray = getWallCGface(CType(curEle, Element), curWallUpheight, curWallDownheight)
                                Dim lnX As Line = Nothing, lnY As Line = Nothing
                                Dim dblX As Double = 0, dblY As Double = 0
                                Dim msg As String = StringTable.Store.GetString(6834)
                                ' This builds an in-plane X/Y frame for the face, which both the
                                ' wall outline and each element face are projected through.
                                ' Sharing one frame keeps their 2D coordinates comparable.
                                Call CalcGeometry3D.GetRelativeCoordinate(ca, lnX, lnY, dblY, dblX, msg)
                                '此处假设X轴和楼层线方向一致
                                Dim com As CADLib.GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(ca, lnX, lnY, msg, dblX, dblY)
                                ' The face normal comes from the cross product of the first edge
                                ' and the first later edge that is neither parallel nor
                                ' antiparallel to it. ptNorm stays Nothing if every later edge is
                                ' parallel to the first.
                                Dim ptNorm As XYZ = Nothing
                                Dim firstCurve As Curve = ca.Item(0)
                                Dim ptFirstSt As XYZ = firstCurve.GetEndPoint(0)
                                Dim ptFirstEd As XYZ = firstCurve.GetEndPoint(1)
                                Dim lnFirst As Line = Line.CreateBound(ptFirstSt, ptFirstEd)
                                For j As Integer = 1 To ca.Size - 1
                                    Dim curve As Curve = ca.Item(j)
                                    Dim ptSt As XYZ = curve.GetEndPoint(0)
                                    Dim ptEd As XYZ = curve.GetEndPoint(1)
                                    Dim lnY1 As Line = Line.CreateBound(ptSt, ptEd)
                                    ' Edges within PRECISION of 0 or π radians of the first edge
                                    ' are skipped, since their cross product would be near zero.
                                    If Abs(lnFirst.Direction.AngleTo(lnY1.Direction) - PI) < PRECISION OrElse Abs(lnFirst.Direction.AngleTo(lnY1.Direction)) < PRECISION Then
                                        Continue For
                                    Else
                                        ptNorm = lnFirst.Direction.CrossProduct(lnY1.Direction)
                                        Exit For
                                    End If
                                Next
                                '根据法线找MCDFace
                                For Each mcdFace As CurveArray In lstMCDFace
                                    ' This measures the distance from the face's first point to
                                    ' the wall face. The sign of the normal is unknown, so the
                                    ' face is shifted by this distance both ways.
                                    Dim dist As Double = DecorateClass.CalcPointToFaceDistance(mcdFace.Item(0).GetEndPoint(0), ca)
                                    Dim lnDist As XYZ = ptNorm * dist
                                    Dim dir As XYZ = lnDist.Negate()
                                    Dim t1 As Transform = Transform.CreateTranslation(lnDist)
                                    Dim t2 As Transform = Transform.CreateTranslation(dir)
                                    Dim ca11 As New CurveArray
                                    Dim ca12 As New CurveArray
                                    For Each c As Curve In mcdFace
                                        ca11.Append(c.CreateTransformed(t1))
                                        ca12.Append(c.CreateTransformed(t2))
                                    Next

                                    Dim comMcd As GraphicsBlock = Nothing
                                    '沿法线方向平移进去
                                    If DecorateClass.CalcPointToFaceDistance(ca11.Item(0).GetEndPoint(0), ca) < PRECISION Then
                                        comMcd = CalcGeometry3D.Transform3DTo2DGraphy(ca11, lnX, lnY, msg, dblX, dblY)
                                    Else
                                        comMcd = CalcGeometry3D.Transform3DTo2DGraphy(ca12, lnX, lnY, msg, dblX, dblY)
                                    End If
                                    If Not comMcd Is Nothing Then
                                        Dim arr As UnionBlock() = Nothing
                                        ' This overlays the projected wall outline with the
                                        ' element outline. The overlap pieces then give the
                                        ' deducted area.
                                        Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, com, comMcd, arr)

                                        If Not arr Is Nothing Then
                                            For Each gp As UnionBlock In arr
                                                dblArea += gp.CalcArea()
                                                For Each gp1 As GraphicsBlock In gp.data
                                                    '这里做处理 不要计算重合部分
                                                    If Not OverlayClass.IsOnObjPath(com, gp1) Then
                                                        dblLen += gp1.CalcLen
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If
                                Next
                            End If

                            '累加面积和长度
                            Dim catName As String = GetComponentClassName(colCrossMCD(i), m_doc, StringTable.Store.GetString(4326))

                            ' The element is classed by its component class name, and each class
                            ' has its own formulas.
                            If catName = StringTable.Store.GetString(6718) OrElse catName = StringTable.Store.GetString(6876) OrElse catName = StringTable.Store.GetString(6884) Then
                                If bIsRect Then
                                    ' The threshold is tested against the full width times height,
                                    ' yet the area added uses only the part inside the band.
                                    If width * height > condition Then
                                        doorWindowArea = doorWindowArea + (width * dblIntersectHeight)
                                        ' Here the formwork is the full perimeter within the band
                                        ' times the ply. For example, width 1000, overlap 1500 and
                                        ' ply 200 give (2000 + 3000) × 200 = 1,000,000, with a
                                        ' deducted area of 1,500,000.
                                        doorWindowTempletArea = doorWindowTempletArea + (2 * width + 2 * dblIntersectHeight) * wallPly
                                        ' The Id string is the collection key, so an element
                                        ' counted across several bands is stored only once, and
                                        ' Add never meets a duplicate key.
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                Else
                                    ' Non-rectangular shapes compare the overlaid area, which is
                                    ' already clipped to the band, against the threshold.
                                    If dblArea > condition Then
                                        doorWindowArea = doorWindowArea + dblArea
                                        doorWindowTempletArea = doorWindowTempletArea + dblLen * wallPly
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                End If
                            ElseIf catName = StringTable.Store.GetString(6828) Then
                                If bIsRect Then
                                    If width * height > condition Then
                                        doorWindowArea = doorWindowArea + (width * dblIntersectHeight)
                                        ' This class counts only one width edge plus the two
                                        ' sides. With width 1000, overlap 1500 and ply 200 this
                                        ' gives (1000 + 3000) × 200 = 800,000.
                                        doorWindowTempletArea = doorWindowTempletArea + (width + 2 * dblIntersectHeight) * wallPly
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                Else
                                    If dblArea > condition Then
                                        doorWindowArea = doorWindowArea + dblArea
                                        doorWindowTempletArea = doorWindowTempletArea + dblLen * wallPly
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                End If
                            ElseIf catName = StringTable.Store.GetString(6840) Then
                                '空圆 直接加
                                doorWindowArea = doorWindowArea + dblArea
                                ' This class is added with no threshold check and no rectangular
                                ' branch. When bIsRect is True, dblArea and dblLen are 0, so it
                                ' adds nothing but is still recorded in col3DCheckId.
                                doorWindowTempletArea = doorWindowTempletArea + dblLen * wallPly
                                If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                    col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                End If
                            Else
                                ' Every other class uses the same formulas as the first group of
                                ' classes: full perimeter on the rectangular path and overlaid
                                ' edge length otherwise.
                                If bIsRect Then
                                    If width * height > condition Then
                                        doorWindowArea = doorWindowArea + (width * dblIntersectHeight)
                                        doorWindowTempletArea = doorWindowTempletArea + (2 * width + 2 * dblIntersectHeight) * wallPly
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                Else
                                    If dblArea > condition Then
                                        doorWindowArea = doorWindowArea + dblArea
                                        doorWindowTempletArea = doorWindowTempletArea + dblLen * wallPly
                                        If Not col3DCheckId.Contains(colCrossMCD(i).Id.ToString) Then
                                            col3DCheckId.Add(colCrossMCD(i).Id, colCrossMCD(i).Id.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

End Class
