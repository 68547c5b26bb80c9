' Measures how much of a girder's side outline is covered by crossing poles, walls and other
' girders, and adds those amounts to separate pole, wall and girder totals. For each crossing
' element whose height range overlaps the girder's, the code builds a plan shape, overlays it on
' the side outline and keeps the overlapping pieces with that element's heights and identity. The
' pieces are then grouped by elevation and ordered through GetOrderObjParamWithoutRepeat. Each
' surviving piece's length times the overlap factor from BaseGraphy.IsCross goes into the total
' for its component class. Ids of the contributing elements are gathered for a later 3D check.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

Imports ElevationLib
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Office.Interop.Excel

Imports System.Windows.Forms
Imports System.Windows.Forms.MessageBox

Imports Microsoft.Office.Interop
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Imports LockClass
Imports System.Math
Imports Func
Imports GraphicsMathLib
Imports ProjectXmlAndImge
Imports BasicToolLib
Imports CommonLib
Imports ProjectMemoryData
Imports CptLib
Imports ImgTableLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' The three area totals are only added to and never reset here, so callers must start them at
    ''' zero. col3DCheckId must already exist. The other inputs may be Nothing or empty, and the
    ''' heights are compared against each crossing element's absolute up and down heights.
    ''' </summary>
    Private Sub CalcPoleWallGirderArea(ByVal listGirder As List(Of Element), ByVal curUpHeight As Double, ByVal curDownHeight As Double, ByVal girderSideLine As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossWall As Collection, ByVal colCrossGirder As Collection, ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, ByRef col3DCheckId As Collection)
        If (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse
            (Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0) OrElse
            (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) Then
            ' Collects every overlapping piece from all three element kinds before any area is
            ' counted, so pieces from different kinds can be ordered and de-duplicated together.
            Dim colLineGraphy As New List(Of LevelLineGraphy)()

            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
                For Each peleElem As Element In colCrossPole
                    Dim curPoleElemUpHeight As Integer = 0
                    Dim curPoleElemDownHeight As Integer = 0
                    ' Pole heights come back as Integers and are compared against the girder's
                    ' Double heights.
                    GetPoleAbsoluteUDHeight(m_doc, peleElem, curPoleElemUpHeight, curPoleElemDownHeight)
                    Dim side As Double = 0.0
                    ' Here side is only needed so the overload can be called; the value that
                    ' scales the area is worked out again per piece in the final loop.
                    If BaseGraphy.IsCross(curPoleElemUpHeight, curPoleElemDownHeight, curUpHeight, curDownHeight, side) Then
                        Dim poleAreaObj As GraphicsBlock = Nothing
                        GetComponentAreaGraphy(m_doc, m_app, peleElem, poleAreaObj)
                        If Not poleAreaObj Is Nothing Then
                            ' 获取与侧面轮廓线相交部分线段
                            Dim overelem() As GraphicsBlock = Nothing
                            ' overelem holds the parts of the girder side outline that fall inside
                            ' the pole's area shape; Nothing means no overlap and the pole adds
                            ' nothing.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, poleAreaObj, overelem)
                            If Not overelem Is Nothing Then
                                For Each eleGrap In overelem
                                    ' Each piece carries its owner's up and down heights and the
                                    ' element itself, so it can be classified and height-checked
                                    ' after the later ordering step.
                                    Dim curlineGraphy As New LevelLineGraphy()
                                    curlineGraphy.lineGraphy = CType(eleGrap, GraphicsBlock)
                                    curlineGraphy.upheight = curPoleElemUpHeight
                                    curlineGraphy.downheight = curPoleElemDownHeight
                                    curlineGraphy.elem = peleElem
                                    colLineGraphy.Add(curlineGraphy)
                                Next
                            End If
                        End If
                    End If
                Next
            End If

            ' One Judgement instance serves both the T-wall test and the final pole, girder and
            ' wall classification.
            Dim pyg As New Judgement()
            If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                For Each wallElem As Element In colCrossWall
                    ' Elements in colCrossWall that are not Wall instances are skipped silently.
                    If TypeOf wallElem Is Wall Then
                        Dim curWallElemUpHeight As Integer = 0
                        Dim curWallElemDownHeight As Integer = 0
                        GetWallAbsoluteUDHeight(wallElem.Document, wallElem, curWallElemUpHeight, curWallElemDownHeight)
                        If (IsCross(curUpHeight, curDownHeight, curWallElemUpHeight, curWallElemDownHeight)) Then
                            Dim wallInfl As GraphicsBlock = GetWallMidlineObj(wallElem)
                            Dim colTfacewall As New Collection()
                            Dim colWallintersectElement As List(Of Element) = Nothing
                            ' When only one or some components are being calculated, the search
                            ' for connected walls is limited to walls. Otherwise every element
                            ' intersecting the wall's box is gathered.
                            If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                                colWallintersectElement = GetIntersectElementWithoutExpend(m_doc,
                                    wallElem, GetType(Wall), BuiltInCategory.OST_Walls)
                            Else
                                colWallintersectElement = GetAllIntersectElemInBox(wallElem.Document, wallElem, False, False, False)
                            End If

                            If (Not colWallintersectElement Is Nothing) Then
                                For Each eleTemp As Element In colWallintersectElement
                                    '当相连墙体为正T连接才添加
                                    If (pyg.IsTWall(m_doc, eleTemp)) Then
                                        ' Only walls meeting this wall in a true T join are passed
                                        ' on to extend the midline.
                                        colTfacewall.Add(eleTemp)
                                    End If
                                Next
                            End If
                            '   对于正T连接的墙应进行延长
                            wallInfl = GetExtendWallLocation(wallInfl, wallElem, colTfacewall)

                            ' If the extended midline cannot be built, the wall gives no pieces.
                            If Not wallInfl Is Nothing Then
                                '   构建墙面积区域
                                Dim plyWall As Double = GetWallPlyByType(m_doc, wallElem)
                                ' The area shape is offset half the wall thickness to each side of
                                ' the midline. For example, a 240 thick wall gives a band 120
                                ' either side, so 240 wide overall.
                                Dim wallGeo As GraphicsBlock = GetAreaObj(wallInfl, plyWall / 2)
                                If Not wallGeo Is Nothing Then
                                    Dim overelem() As GraphicsBlock = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, wallGeo, overelem)
                                    If Not overelem Is Nothing Then
                                        For Each eleGrap In overelem
                                            Dim curlineGraphy As New LevelLineGraphy()
                                            curlineGraphy.lineGraphy = CType(eleGrap, GraphicsBlock)
                                            curlineGraphy.upheight = curWallElemUpHeight
                                            curlineGraphy.downheight = curWallElemDownHeight
                                            curlineGraphy.elem = wallElem
                                            colLineGraphy.Add(curlineGraphy)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
                For Each girderCrossItem As Element In colCrossGirder
                    ' Any crossing girder that is the same object as one in listGirder is skipped.
                    ' A Nothing listGirder excludes none.
                    If listGirder Is Nothing OrElse Not listGirder.Any(Function(girderItem) girderItem Is girderCrossItem) Then
                        Dim curGirderCrossElemUpHeight, curGirderCrossElemDownHeight As Integer
                        curGirderCrossElemUpHeight = 0
                        curGirderCrossElemDownHeight = 0
                        ' This routine takes the down height before the up height, unlike the pole
                        ' and wall height routines.
                        GetQFAbsoluteUDHeight(m_doc, m_app, girderCrossItem, curGirderCrossElemDownHeight, curGirderCrossElemUpHeight)
                        If (IsCross(curUpHeight, curDownHeight, curGirderCrossElemUpHeight, curGirderCrossElemDownHeight)) Then
                            Dim girderGeo As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girderCrossItem)
                            If Not girderGeo Is Nothing Then
                                Dim overelem() As GraphicsBlock = Nothing
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, girderGeo, overelem)
                                If Not overelem Is Nothing Then
                                    For Each eleGrap In overelem
                                        Dim curlineGraphy As New LevelLineGraphy()
                                        curlineGraphy.lineGraphy = CType(eleGrap, GraphicsBlock)
                                        curlineGraphy.upheight = curGirderCrossElemUpHeight
                                        curlineGraphy.downheight = curGirderCrossElemDownHeight
                                        curlineGraphy.elem = girderCrossItem
                                        colLineGraphy.Add(curlineGraphy)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' These name-keyed collections of parameter keys are passed unchanged to the ordering
            ' routine together with the collected pieces.
            Dim subpoleBeamWall As New Collection()
            subpoleBeamWall.Add(keyDiameterTua, keyDiameterTua)
            subpoleBeamWall.Add(keyDiameterShua, keyDiameterShua)
            subpoleBeamWall.Add(keyAngleWidth, keyAngleWidth)

            Dim subegl As New Collection()
            subegl.Add(keyLatitudeDistance, keyLatitudeDistance)
            subegl.Add(keyLatitudeSpace, keyLatitudeSpace)

            Dim subegwd As New Collection()
            subegwd.Add(keyVertDistance, keyVertDistance)
            subegwd.Add(keyVertTuaPlyWidth, keyVertTuaPlyWidth)
            subegwd.Add(keyVertShuaPlyWidth, keyVertShuaPlyWidth)
            subegwd.Add(keyVertAnglePlyWidth, keyVertAnglePlyWidth)

            Dim subLNum As New Collection()
            subLNum.Add(keyLatitudeNumber, keyLatitudeNumber)
            subLNum.Add(keyLongtitudeNumber, keyLongtitudeNumber)

            ' Pieces are grouped into lists by elevation, and each non-empty group is handled on
            ' its own.
            Dim pyLine As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(colLineGraphy)
            If Not pyLine Is Nothing Then
                For Each ppyLine As List(Of LevelLineGraphy) In pyLine
                    If Not ppyLine.Count = 0 Then
                        ' 添加轮廓线属性信息，并排序
                        Dim propertyCollect As New Collection()
                        ' Each piece is flattened into four entries in this order: outline piece,
                        ' up height, down height and element id. The loop below relies on this
                        ' order.
                        For Each pp In ppyLine
                            propertyCollect.Add(pp.lineGraphy)
                            propertyCollect.Add(pp.upheight)
                            propertyCollect.Add(pp.downheight)
                            propertyCollect.Add(pp.elem.Id.IntegerValue)
                        Next
                        Dim subPropertyCollect As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(girderSideLine, subpoleBeamWall, subegl, subegwd, subLNum, propertyCollect, subPropertyCollect)

                        If Not subPropertyCollect Is Nothing AndAlso subPropertyCollect.Count > 0 Then
                            ' The result uses the same four-entry layout with 1-based indexes. For
                            ' example, with 8 items, i takes 1 and 5, and items i to i+3 describe
                            ' one piece.
                            For i As Integer = 1 To subPropertyCollect.Count Step 4
                                ' An id of 0 or a missing outline piece marks an entry with
                                ' nothing to measure.
                                If subPropertyCollect.Item(i + 3) = 0 OrElse subPropertyCollect.Item(i) Is Nothing Then
                                    Continue For
                                End If
                                ' The component class is read from the document element with the
                                ' stored id, and it decides which total the piece feeds.
                                Dim componentClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(subPropertyCollect.Item(i + 3)))), m_doc, keyExComClass)
                                ' side is an Integer here, so the factor that multiplies each
                                ' length is a whole number.
                                Dim side As Integer = 0
                                ' The piece's own up and down heights are checked again against
                                ' the girder's range. Pieces from elements that do not overlap add
                                ' nothing and are not recorded.
                                If Not BaseGraphy.IsCross(curUpHeight,
                                                          curDownHeight,
                                                          subPropertyCollect.Item(i + 1),
                                                          subPropertyCollect.Item(i + 2),
                                                          side) Then
                                    Continue For
                                End If
                                ' Length times side goes into the matching total. A piece whose
                                ' class is not a pole, main girder or wall adds no area, but its
                                ' id is still recorded below.
                                If pyg.IsPole(componentClass) Then
                                    poleArea += CType(subPropertyCollect.Item(i), GraphicsBlock).CalcLen() * side
                                ElseIf pyg.IsMainGirder(componentClass) Then
                                    girderArea += CType(subPropertyCollect.Item(i), GraphicsBlock).CalcLen() * side
                                ElseIf pyg.IsWall(componentClass) Then
                                    wallArea += CType(subPropertyCollect.Item(i), GraphicsBlock).CalcLen() * side
                                End If
                                ' The id string is used as the collection key. Checking Contains
                                ' first avoids the error Collection.Add raises for a duplicate key
                                ' when an element gives several pieces.
                                If Not col3DCheckId.Contains(subPropertyCollect.Item(i + 3).ToString()) Then
                                    col3DCheckId.Add(subPropertyCollect.Item(i + 3), subPropertyCollect.Item(i + 3).ToString())
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub
End Class
