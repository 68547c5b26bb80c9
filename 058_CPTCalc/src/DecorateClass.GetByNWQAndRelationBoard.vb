' Finds building elements related to the current decoration component in a Revit document. Two
' lookups scan a collection of crossing elements. Each returns the first element of one component
' class (qqClsName or tjxClsName) whose height range passes IsCross against the decoration's
' lineDecoUpHeight and lineDecoDownHeight, and whose line graphics overlap CurGraphy. Two board
' lookups gather the floor slabs whose height range crosses or adjoins the element's and whose
' bottom area overlaps a supplied area graphic. A helper narrows a line decoration's height range
' to the part it shares with its attached wall.
Imports Func.PubFunc
Imports CadLib.CadOprClass
Imports CadLib.JsonOpr
Imports System.Windows
Imports CadLib.Constants
Imports CadLib.BaseGraphy
Imports CadLib.Layers
Imports CadLib.PtClass
Imports GraphicsMathLib
Imports GraphicsMathLib.BaseGraphicsMath
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PlnClass
Imports GraphicsMathLib.LineClass
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib.MemoryProperDataClass
Imports CptLib.BaseFunc
Imports GraphicsMathLib.GeometryClass
Imports CadLib
Imports GraphicsMathLib.OverlayClass.PolygonToPolygonDis

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    Private Function GetQQbyNWQ(ByVal colCrossLineDecorate As Collection, ByVal doc As Document, ByVal curele As Element) As Element
        If colCrossLineDecorate Is Nothing OrElse colCrossLineDecorate Is Nothing Then
            Return Nothing
        Else
            Dim upHeight As Integer = 0
            Dim dwHeight As Integer = 0
            ' The decoration's own range is read from the lineDecoUpHeight and lineDecoDownHeight
            ' fields, so these must hold the current decoration's values before the call; the
            ' curele argument plays no part in the result.
            upHeight = lineDecoUpHeight
            dwHeight = lineDecoDownHeight
            ' The first match in collection order is returned; a collection with no match falls
            ' through to Nothing.
            For Each elem As Element In colCrossLineDecorate

                If GetComponentClassName(elem, doc) = ElementClass.qqClsName Then
                    Dim elemUpHeight As Integer = 0
                    Dim elemDwHeight As Integer = 0
                    ' The class name is read through the doc argument, but heights and line
                    ' graphics are read through m_doc.
                    GetWallAbsoluteUDHeight(m_doc, elem, elemUpHeight, elemDwHeight)
                    If IsCross(upHeight, dwHeight, elemUpHeight, elemDwHeight) Then
                        Dim qqGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, elem)
                        Dim decoGraphy As GraphicsBlock

                        decoGraphy = Me.CurGraphy
                        ' The candidate's plan line graphics are tested against the decoration's
                        ' current graphics held in CurGraphy.
                        If GraphicsMathLib.OverlayClass.IsOverLineGraphy(qqGraphy, decoGraphy) Then '位于窗墙里面
                            Return elem
                        End If
                    End If
                End If
            Next

            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Follows the same search as GetQQbyNWQ but for the tjxClsName class; an empty collection
    ''' returns Nothing before any lookup.
    ''' </summary>
    Private Function GetTJXbyNWQ(ByVal colCrossLineDecorate As Collection, ByVal doc As Document, ByVal curele As Element) As Element
        If colCrossLineDecorate Is Nothing OrElse colCrossLineDecorate.Count = 0 Then
            Return Nothing
        End If

        Dim upHeight As Integer = 0
        Dim dwHeight As Integer = 0
        upHeight = lineDecoUpHeight
        dwHeight = lineDecoDownHeight

        For Each elem As Element In colCrossLineDecorate

            If GetComponentClassName(elem, doc) = ElementClass.tjxClsName Then
                Dim elemUpHeight As Integer = 0
                Dim elemDwHeight As Integer = 0
                GetWallAbsoluteUDHeight(m_doc, elem, elemUpHeight, elemDwHeight)
                If IsCross(upHeight, dwHeight, elemUpHeight, elemDwHeight) Then
                    Dim tjxGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, elem)
                    Dim decoGraphy As GraphicsBlock = CurGraphy
                    If (GraphicsMathLib.OverlayClass.IsOverLineGraphy(tjxGraphy, decoGraphy)) Then '位于窗墙里面
                        Return elem
                    End If
                End If
            End If
        Next

        Return Nothing
    End Function


    '获取修饰构件相关联的建筑板
    Private Function GetLDMRelationBoard(ByVal colCrossFloor As Collection, ByVal elem As Element, ByVal decoAraeGraphy As GraphicsBlock) As List(Of Element)
        Dim relationBoard As New List(Of Element) '返回的相关联楼板
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 OrElse decoAraeGraphy Is Nothing Then Return relationBoard '不满足条件的情况返回
        Dim iElemUp As Integer = 0
        Dim iElemDw As Integer = 0
        ' The element's range comes from the board height routine, so both sides of each
        ' comparison are measured the same way.
        GetBoardAbsoluteUDHeight(m_doc, elem, iElemUp, iElemDw)
        For Each board As Element In colCrossFloor
            Dim iBoardUp As Integer = 0
            Dim iBoardDw As Integer = 0
            GetBoardAbsoluteUDHeight(m_doc, board, iBoardUp, iBoardDw)
            ' A board qualifies when the ranges cross, or when the element's bottom lies within 50
            ' plus DedMcmPRECISION of the board's top, meaning the board sits just below. For
            ' example, an element bottom of 3000 and a board top of 2960 differ by 40 and pass.
            If IsCross(iElemUp, iElemDw, iBoardUp, iBoardDw) OrElse Math.Abs(iElemDw - iBoardUp) <= 50 + DedMcmPRECISION Then '高程段两两相交,且为相邻楼板=50   
                Dim decAreaGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
                ' Boards that yield no bottom area object are skipped instead of stopping the
                ' scan.
                If decAreaGraphy IsNot Nothing Then

                    ' The board's bottom area is passed first and the decoration area second in
                    ' this overlap test.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(decAreaGraphy, decoAraeGraphy) Then
                        relationBoard.Add(board)
                    End If
                End If
            End If
        Next
        Return relationBoard ''返回相交的建筑板                                                    
    End Function

    ''' <summary>
    ''' 获取与修饰构件相关连的建筑板
    ''' </summary>
    ''' <param name="colCrossFloor">相交的建筑板集合</param>
    ''' <param name="doc">revit 文档</param>
    ''' <param name="curElem">当前修饰构件</param>
    ''' <param name="decoAreaGraphy">修饰构件与相交的建筑最下面一层楼板的相交区域</param>
    ''' <returns>相关联的建筑板</returns>
    ''' <remarks></remarks>
    Public Function GetRelationBoard(ByVal colCrossFloor As Collection, ByVal doc As Document, ByVal curElem As Element, ByVal decoAreaGraphy As GraphicsBlock) As List(Of Element)
        Dim relationBoard As New List(Of Element) '返回的相关联楼板
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return relationBoard '不满足条件的情况返回

        Dim iElemUp As Integer = 0
        Dim iElemDw As Integer = 0
        GetBoardAbsoluteUDHeight(m_doc, curElem, iElemUp, iElemDw)
        For Each board As Element In colCrossFloor
            Dim iBoardUp As Integer = 0
            Dim iBoardDw As Integer = 0
            GetBoardAbsoluteUDHeight(m_doc, board, iBoardUp, iBoardDw)
            ' Adjacency is measured the other way here: the board's bottom must lie within 50 plus
            ' DedMcmPRECISION of the element's top, so a board resting just above qualifies. For
            ' example, an element top of 3000 and a board bottom of 3030 pass with a gap of 30.
            If IsCross(iElemUp, iElemDw, iBoardUp, iBoardDw) OrElse Math.Abs(iBoardDw - iElemUp) <= 50 + DedMcmPRECISION Then '高程段两两相交,且为相邻楼板=50                
                Dim decoAreaCvrt3d As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
                If decoAreaCvrt3d IsNot Nothing Then

                    ' The argument order is the reverse of GetLDMRelationBoard's: the supplied
                    ' decoration area comes first and the board's bottom area second.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(decoAreaGraphy, decoAreaCvrt3d) Then '判断两者的底部分割面是否相交
                        relationBoard.Add(board)

                    End If
                End If
            End If
        Next
        ' The qualifying boards come back in collection order; the list is empty when none match.
        Return relationBoard ''返回相交的建筑板     
    End Function
    Private Sub GetLineDecorateUpDownheight(ByVal doc As Document, ByVal attachWall As Element, ByVal deco As Element, _
                                             ByRef upheight As Double, ByRef downheight As Double)
        Dim wallUpHeight As Double = 0
        Dim wallDwHeight As Double = 0
        GetWallAbsoluteUDHeight(doc, attachWall, wallUpHeight, wallDwHeight)
        Dim decoUpHeight As Double = 0
        Dim decoDwHeight As Double = 0

        GetWallAbsoluteUDHeight(doc, deco, decoUpHeight, decoDwHeight)
        ' The result is the overlap of the two ranges, taking the lower top and the higher bottom.
        ' For example, a wall spanning 0 to 3000 and a decoration spanning 500 to 3500 give 500 to
        ' 3000. When the ranges do not overlap, downheight ends up above upheight.
        upheight = Math.Min(wallUpHeight, decoUpHeight)
        downheight = Math.Max(wallDwHeight, decoDwHeight)
    End Sub
End Class
