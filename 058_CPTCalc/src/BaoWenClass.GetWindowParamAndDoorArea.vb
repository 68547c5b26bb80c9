' Collects window and door measurements for one wall as it crosses a room region, and measures the
' distance from a point to the plane of a Revit face. Each door or window is reduced to a planar
' location shape and clipped against the wall-room cross shape. The clipped length gives its
' width, and heights come from the elevation helpers in MemoryProperDataClass. Both measuring
' routines read the shared m_doc and m_app. CalcDoorArea also reads the lineDecoUpheight and
' lineDecoDownheight fields. Results go back through ByRef collections, with four entries added
' for each counted element.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports System.Math
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CadLib.CLineClass
Imports CadLib.CDbl3Class
Imports GraphicsMathLib
Imports GraphicsMathLib.MathModule
Imports ElevationLib
Imports RevitLib
Imports CMCDClass = ElevationLib.CMechanicalClass
Imports OPTypeClass = ElevationLib.OPTypeClass
Imports ProjectXmlAndImge

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    '上翻边高度
    '下翻边高度


    ''' <summary>
    ''' 得到窗参数
    ''' </summary>
    Private Sub GetWindowParam(ByVal colCrossMCD As Collection, ByVal wallElem As Element, ByVal crossObj As GraphicsBlock, ByRef windowParam As Collection)
        ' An empty or missing collection leaves windowParam unchanged. Otherwise the caller must
        ' pass a non-null windowParam, because entries are added to it directly.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Exit Sub
        Dim windowIndex As Integer = 0
        For windowIndex = 1 To colCrossMCD.Count
            Dim windowElem As Element = Nothing
            If TypeOf colCrossMCD(windowIndex) Is FamilyInstance Then
                ' For a family instance the host element is kept, while an Opening stands for
                ' itself; this element later supplies the lower height that windowH is measured
                ' against.
                windowElem = CType(colCrossMCD(windowIndex), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD(windowIndex) Is Opening Then
                windowElem = CType(colCrossMCD(windowIndex), Opening)
            End If
            If windowElem Is Nothing Then
                Continue For
            End If

            Dim doorObj As GraphicsBlock = Nothing
            If TypeOf colCrossMCD(windowIndex) Is Opening Then
                doorObj = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD(windowIndex))
            Else
                doorObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD(windowIndex))
            End If
            If doorObj Is Nothing Then
                Continue For
            End If
            Dim doorObj1 As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, doorObj)

            Dim doorPartObj As GraphicsBlock = Nothing
            ' Clipping to crossObj keeps only the part of the window inside the room, so a window
            ' that is half outside contributes only half its length as windowW.
            doorPartObj = LayerObjectClass.GetCrossPartObj(doorObj1, crossObj)
            If doorPartObj Is Nothing OrElse doorPartObj.CalcLen() <= 0 Then
                Continue For
            End If

            Dim windowH As Double = 0
            Dim windowW As Double = 0
            Dim windowD As Double = 0
            Dim windowComponentComment As String = String.Empty
            windowW = doorPartObj.CalcLen()

            ' A literal 0 fills the first output slot, so only the second output, windowD, is
            ' kept.
            MemoryProperDataClass.GetMCDWH(m_doc, colCrossMCD(windowIndex), 0, windowD)
            Dim topAbsoluteHeight As Integer = 0
            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD(windowIndex), 0, topAbsoluteHeight)
            If Not windowElem Is Nothing Then
                Dim bottomAbsoluteHeight As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, windowElem, 0, bottomAbsoluteHeight)
                ' Abs makes the height independent of which elevation is larger.
                windowH = Abs(topAbsoluteHeight - bottomAbsoluteHeight)
            End If

            windowComponentComment = MemoryProperDataClass.GetComponentClassName(colCrossMCD(windowIndex), m_doc, SeparatorClass.COMPONENT)

            ' Four entries are added per window, in the order height, width, depth, component
            ' name, so readers must step through windowParam in groups of four.
            windowParam.Add(windowH)
            windowParam.Add(windowW)
            windowParam.Add(windowD)
            windowParam.Add(windowComponentComment)
        Next
    End Sub

    ''' <summary>
    ''' 计算实体门的面积
    ''' </summary>
    ''' <param name="colCrossMCD">与墙相交的门集合</param>
    ''' <param name="crossObj">墙与房间的相交图元</param>
    ''' <param name="doorWidth">门宽 增加门窗洞的宽度</param>
    ''' <remarks>面积不扣减门窗洞的面积</remarks>
    Private Function CalcDoorArea(ByVal colCrossMCD As Collection, ByVal crossObj As GraphicsBlock, _
                                  ByRef doorWidth As Double, ByVal wall As Element, _
                                  ByRef doorParam As Collection, ByRef doorAreaFormula As String, _
                                  ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' The formula text is cleared on each call, but doorWidth is not, so widths add onto
        ' whatever the caller passed in.
        doorAreaFormula = ""

        Dim doorHeight As Integer = 0
        Dim doorLen() As Double = Nothing
        Dim doorH() As Double = Nothing

        If doorParam Is Nothing Then
            doorParam = New Collection
        End If

        Dim doorCrossObj() As GraphicsBlock = Nothing
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If

        Dim doorTopY As Integer = 0
        Dim doorDownY As Integer = 0
        ' Doors count only for the height they overlap within the band between these two heights.
        doorTopY = lineDecoUpheight
        doorDownY = lineDecoDownheight

        Dim wallNum As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        Dim doorDec As Double = 0
        Dim doorThick As Integer = 0
        Dim doorHeightPM3D As Integer = 100

        '考虑设备层中编辑的基于图元的标高值对标高计算的影响
        '计算墙底部的绝对标高
        Dim wallDownZValue As Double = 0
        Dim wallDeltaHeight As Double = 0

        ' Of the two outputs, only wallDeltaHeight is used later, where it is compared with each
        ' door's top elevation.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallDownZValue, wallDeltaHeight)


        Dim i As Integer = 0
        For i = 1 To colCrossMCD.Count
            Dim doorMCD As Element = colCrossMCD(i)

            ' Only elements whose component property equals "门" (door) are counted; windows and
            ' other crossing elements are skipped.
            If RevitDBOClass.GetProperValue(doorMCD, m_doc, SeparatorClass.COMPONENT) <> "门" Then
                Continue For
            End If

            Dim doorBottomElevation As Double = 0
            Dim doorTopElevation As Double = 0

            '考虑设备层中编辑的基于图元的标高值对标高计算的影响
            MemoryProperDataClass.GetMCDRealUDHeight(m_doc, doorMCD, doorBottomElevation, doorTopElevation)

            '门的高 绝对标高 
            Dim doorAH As Double = 0

            '判断门与切割物体是否相交
            '看相交的长度
            If Not BaseGraphy.IsCross(doorTopY, doorDownY, doorBottomElevation, doorTopElevation, doorAH) Then
                ' Doors that IsCross reports as not overlapping the band are skipped; for the
                ' rest, doorAH holds the height used below as the door's height.
                Continue For
            End If

            '门所在的对象
            Dim hostObj As Element = Nothing

            '得到门所在的墙
            If TypeOf doorMCD Is FamilyInstance Then
                hostObj = CType(doorMCD, FamilyInstance).Host
            ElseIf TypeOf doorMCD Is Opening Then
                hostObj = CType(doorMCD, Opening).Host
            End If
            ' A Wall listed among the crossing elements needs no host; any other element without
            ' one is skipped.
            If hostObj Is Nothing AndAlso Not TypeOf doorMCD Is Wall Then
                Continue For
            End If

            '门所在的未加宽的图元
            Dim doorObj As GraphicsBlock = Nothing

            If TypeOf doorMCD Is Wall Then
                doorObj = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, doorMCD)
            ElseIf TypeOf doorMCD Is Opening Then
                doorObj = BaseGraphy.ConstructHoleLocation(m_doc, doorMCD)
            ElseIf TypeOf doorMCD Is FamilyInstance Then
                doorObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, doorMCD)
            End If

            If doorObj Is Nothing Then
                Continue For
            End If

            '门在房间中的部分
            Dim doorPartObj As GraphicsBlock = Nothing

            '求出门在房间中的部分
            doorPartObj = LayerObjectClass.GetCrossPartObj(doorObj, crossObj)

            '门在房间中的长度大于0
            If Not doorPartObj Is Nothing AndAlso doorPartObj.CalcLen() > 0 Then
                Dim doorWH As Double = 0
                Dim doorTIc As Double = 0

                doorWH = 0
                doorTIc = 0
                MemoryProperDataClass.GetMCDWH(m_doc, doorMCD, doorTIc, doorWH)

                '增加门窗洞的宽度
                doorWidth += doorPartObj.CalcLen()


                ' This adds clipped length times overlap height, an area, and rounds it to an
                ' Integer on each addition; for example, 900 by 2100 adds 1,890,000.
                doorHeight += doorPartObj.CalcLen() * doorAH

                ' doorCrossObj and doorH grow together by one slot per counted door, so index i in
                ' both refers to the same door.
                If doorCrossObj Is Nothing Then
                    '门在房间中的图元
                    ReDim doorCrossObj(0)
                    '门的高
                    ReDim doorH(0)
                Else
                    ReDim Preserve doorCrossObj(UBound(doorCrossObj) + 1)
                    ReDim Preserve doorH(UBound(doorH) + 1)
                End If

                doorCrossObj(UBound(doorCrossObj)) = doorPartObj
                '门的高
                doorH(UBound(doorH)) = doorAH

                ' Each door appends a term such as 0.9乘2.1加 for 900 by 2100 after dividing by
                ' 1000; a trailing 加 remains after the last term.
                doorAreaFormula = doorAreaFormula & CTDbl(doorPartObj.CalcLen / 1000) & "乘" & CTDbl(doorAH / 1000) & "加"

                '扣减洞部分的计算方式
                If Abs(wallDeltaHeight - doorTopElevation) < 1 OrElse doorTopElevation <= wallDeltaHeight Then
                    ' When the door top is at or below wallDeltaHeight, or within 1 above it,
                    ' three edges are summed. For 900 by 2100 that gives 900 + 4200 = 5100,
                    ' whereas the full perimeter in the other branch gives (900 + 2100) * 2 =
                    ' 6000.
                    doorDec = doorPartObj.CalcLen() + 2 * doorAH
                Else
                    '设备层中的距离是从顶部和底部到墙的距离 这个值是传给后台相同的 应该就是少了门厚度的一般
                    doorDec = (doorPartObj.CalcLen() + doorAH) * 2


                End If

                ' Like windowParam, doorParam receives four entries per counted door: wall ply,
                ' deduction length, thickness and the fixed value 100.
                doorParam.Add(wallNum)
                doorParam.Add(doorDec)

                doorThick = 0
                Dim v As String = RevitDBOClass.GetProperValue(doorMCD.Document.GetElement(doorMCD.GetTypeId()), doorMCD.Document, SeparatorClass.THEREISAHOLE)
                If Not v Is Nothing AndAlso IsNumeric(v) Then
                    ' The thickness comes from the door's type, not the instance; a missing or
                    ' non-numeric value leaves it at 0.
                    doorThick = v
                End If

                doorParam.Add(doorThick)
                doorParam.Add(doorHeightPM3D)

                ' The id string is the key, so an element already recorded, even from an earlier
                ' call, is not added again; adding a duplicate key would otherwise throw.
                If Not QM3DCheckIdClass.colMCD.Contains(doorMCD.Id.IntegerValue.ToString) Then
                    QM3DCheckIdClass.colMCD.Add(doorMCD.Id.IntegerValue, doorMCD.Id.IntegerValue.ToString)
                End If

            End If
        Next

        '删除重复的部分
        If Not doorLen Is Nothing Then
            doorAreaFormula = ""
            Dim si As Integer = 1
            For i = 0 To UBound(doorCrossObj)

                If Not doorCrossObj(i) Is Nothing Then
                    Dim a As Double = doorCrossObj(i).CalcLen()
                    Dim b = doorH(i)
                    For j = i + 1 To UBound(doorCrossObj)
                        If Not doorCrossObj(j) Is Nothing Then
                            If Abs(doorCrossObj(j).CalcLen() - a) < 1 And Abs(doorH(j) - b) < 1 Then
                                si = si + 1
                                doorCrossObj(j) = Nothing
                            End If
                        End If
                    Next
                    If si = 1 Then
                        doorAreaFormula += "加" & CTDbl(a / 1000) & "乘" & CTDbl(b / 1000) & "乘1"
                    Else
                        doorAreaFormula += "加" & CTDbl(a / 1000) & "乘" & CTDbl(b / 1000) & "乘" & si & "减去"
                    End If
                    si = 1
                End If
            Next

        End If

        ' The result is the summed, rounded length-by-height area, not a height, despite the
        ' variable name; zero means no door overlapped both the room and the band.
        Return doorHeight
    End Function

    ''' <summary>
    ''' 计算点到面的距离
    ''' </summary>
    Public Function CalcPointToFaceDistance(ByVal pt As XYZ, ByVal f As Face) As Double
        If pt Is Nothing OrElse f Is Nothing Then
            ' Integer.MaxValue serves as a very large distance when either input is missing.
            Return Integer.MaxValue
        End If

        Dim xyz As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
        ' The first triangulation vertex serves as a point on the face, so the result is the
        ' distance to the plane through that vertex with the normal taken at UV (0.5, 0.5), which
        ' is exact only for planar faces.
        Dim xyz0 As XYZ = f.Triangulate.Vertices(0)

        Dim xyz2 As XYZ = New XYZ(xyz0.X - pt.X, xyz0.Y - pt.Y, xyz0.Z - pt.Z)

        Dim a As Double = xyz.DotProduct(xyz2)

        ' Dividing by the normal's length works even for an unnormalised normal. For example,
        ' normal (0,0,2), vertex z = 10 and point z = 3 give |2 × 7| / 2 = 7.
        Return Abs(a) / Sqrt(Abs(xyz.X * xyz.X + xyz.Y * xyz.Y + xyz.Z * xyz.Z))

    End Function

End Class
