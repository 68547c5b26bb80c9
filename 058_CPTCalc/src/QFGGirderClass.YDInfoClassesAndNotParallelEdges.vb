' Holds private data holders for intersection lines, volumes, lengths and per-category values,
' plus three helpers in the partial QFGGirderClass. isCalcPolygon reads the current element's
' height range, builds its area graphic and scans a collection of crossing elements, stopping at
' the first one that overlaps in height and has a coefficient other than 1. GetNotParallelEdges1
' and GetNotParallelEdges2 break a wall area outline into edges in the same way, then split them
' by whether LayerObjectClass.IsParallelObj reports each edge parallel to the wall centre line.
' Between the two methods, every edge lands in exactly one of their results.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitOp = Op
Imports ComponentLib
Imports CadLib
Imports ElevationLib
Imports ComponentProper
Imports ProjectXmlAndImge
Imports GraphicsMathLib
Imports ReportCommonLib
Imports TJReportData
Imports CommonLib
Imports System.Data.SQLite

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "辅助类"
    ''' <summary>
    ''' 圆弧增加工程量的辅助类
    ''' </summary>
    ''' <remarks></remarks>
    Private Class YDInterElem
        ''' <summary>
        ''' 被挖空的柱交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterPole As Collection
        ''' <summary>
        ''' 被挖空的连梁交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterGirder As Collection
        ''' <summary>
        ''' 被挖空的T型墙交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterTWall As Collection
        ''' <summary>
        ''' 被挖空的Q墙交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterQWall As Collection
        ''' <summary>
        ''' 被挖空的洞口交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterBoard As Collection
        ''' <summary>
        ''' 被挖空的其它圈梁构件交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterQFG1 As Collection
        ''' <summary>
        ''' 被挖空的圈梁交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterQFG2 As Collection
        ''' <summary>
        ''' 被挖空的构造柱交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterCT As Collection
        ''' <summary>
        ''' 被挖空的圆弧阳台交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterYD1 As Collection
        ''' <summary>
        ''' 被挖空的圆弧阳台交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterYD2 As Collection
        ''' <summary>
        ''' 被挖空的独立基础交线的集合
        ''' </summary>
        ''' <remarks></remarks>
        Public colInterMCD As Collection
    End Class
    ''' <summary>
    ''' 用于圆弧阳台增加其他的工程量的辅助类
    ''' </summary>
    ''' <remarks></remarks>
    Private Class YDVolInfo
        ''' <summary>
        ''' 柱体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interPoleVol As Double
        ''' <summary>
        ''' 连梁体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interGirderVol As Double
        ''' <summary>
        ''' 墙体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interWallVol As Double
        ''' <summary>
        ''' 门窗体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interBoardVol As Double
        ''' <summary>
        ''' 圈梁体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interQFGVol As Double
        ''' <summary>
        ''' 构造柱体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interCTVol As Double
        ''' <summary>
        ''' 圆弧阳台体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interYDVol As Double
        ''' <summary>
        ''' 基础体积
        ''' </summary>
        ''' <remarks></remarks>
        Public interMCDVol As Double
    End Class
    ''' <summary>
    ''' One length per category, with the same categories as YDVolInfo, where walls share a single
    ''' field.
    ''' </summary>
    Private Class YDLenInfo
        ''' <summary>
        ''' 柱长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interPoleLen As Double
        ''' <summary>
        ''' 连梁长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interGirderLen As Double
        ''' <summary>
        ''' 墙长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interWallLen As Double
        ''' <summary>
        ''' 门窗长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interBoardLen As Double
        ''' <summary>
        ''' 圈梁长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interQFGLen As Double
        ''' <summary>
        ''' 构造柱长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interCTLen As Double
        ''' <summary>
        ''' 圆弧阳台长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interYDLen As Double
        ''' <summary>
        ''' 基础长度
        ''' </summary>
        ''' <remarks></remarks>
        Public interMCDLen As Double
    End Class
    ''' <summary>
    ''' Unlike YDVolInfo and YDLenInfo, walls are split into TWall and QWall here as in YDInterElem,
    ''' while QFG and YD each keep a single field.
    ''' </summary>
    Private Class YDModuleInfo
        Public interPoleModule As Double
        Public interGirderModule As Double
        Public interTWallModule As Double
        Public interQWallModule As Double
        Public interBoardModule As Double
        Public interQFGModule As Double
        Public interCTModule As Double
        Public interYDModule As Double
        Public interMCDModule As Double
    End Class
#End Region

    ''' <summary>
    ''' Returns True only when colCrossGirder has elements and one of them passes both the
    ''' height-overlap test and the coefficient test; in every other case it returns False.
    ''' </summary>
    Private Function isCalcPolygon(ByVal curEle As Element, ByVal colCrossGirder As Collection) As Boolean
        Dim result As Boolean = False
        Dim curDown As Integer = 0
        Dim curUp As Integer = 0
        ' The upper and lower absolute heights come back through the ByRef Integer arguments curUp
        ' and curDown.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curEle, curUp, curDown)
        Dim curGraphyObj As GraphicsBlock = CurGraphy
        ' The area graphic is built before the empty-collection check, so this call runs even when
        ' the method returns False at once.
        ConstructGirderAreaObj(curEle)
        Dim begPt As PointDouble = Nothing
        Dim endPt As PointDouble = Nothing
        curGraphyObj.GetBegEndPoint(begPt, endPt)
        ' A Nothing or empty crossing collection short-circuits to False before any crossing
        ' element is read.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return result
        Else
            For Each crossEle As Element In colCrossGirder
                Dim crossDown As Integer = 0
                Dim crossUp As Integer = 0
                ' Each crossing element's heights are read the same way so that IsCross compares
                ' like with like.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, crossEle, crossUp, crossDown)
                Dim crossLen As Double = 0
                Dim crossGraphy As GraphicsBlock
                ' Only crossings whose height range IsCross accepts against the current element's
                ' range go on to the coefficient test.
                If IsCross(curDown, curUp, crossDown, crossUp, crossLen) Then
                    crossGraphy = GirderBase.ConstructGirderLocationGraphy(PubModule.m_doc, PubModule.m_app, crossEle)
                    ' The tolerance treats values within 0.00001 of 1 as 1. For example, a
                    ' coefficient of 1.000005 is skipped, while 0.8 differs by 0.2 and makes the
                    ' result True. A Nothing location graphic is also skipped.
                    If crossGraphy IsNot Nothing AndAlso Not Math.Abs(GriderClass.GetGirderXS(crossGraphy, crossEle) - 1) < 0.00001 Then
                        Intersect.IsSolidIntersect(curEle, crossEle)
                        result = True
                        ' The loop stops at the first qualifying crossing, so later elements are
                        ' not examined.
                        Exit For
                    End If
                End If
            Next
            Return result
        End If
    End Function

    ''' <summary>
    ''' 获取上表面圈梁边集合
    ''' </summary>
    ''' <param name="wallMidObj">墙中线</param>
    ''' <param name="wallAreaObj">墙面积图形</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNotParallelEdges1(ByVal wallMidObj As GraphicsBlock, ByVal wallAreaObj As GraphicsBlock) As Collection
        ' A wallAreaObj that is neither a PolyLineBlock nor a UnionBlock, including Nothing,
        ' yields an empty collection.
        Dim result As New Collection
        If TypeOf wallAreaObj Is PolyLineBlock Then
            Dim wallAreaPline As PolyLineBlock = TryCast(wallAreaObj, PolyLineBlock)
            Dim temp As GraphicsBlock = Nothing
            ' The loop builds one edge per point except the last. The final pass joins
            ' ps(Length-2) back to ps(0) to close the ring. With five points, the edges are
            ' ps0–ps1, ps1–ps2, ps2–ps3 and ps3–ps0, so ps4 is never read. Arrays of fewer than
            ' two points produce no edges.
            For i As Integer = 0 To wallAreaPline.ps.Length - 2
                If i < wallAreaPline.ps.Length - 2 Then
                    temp = LayerObjectClass.ConstructGraphy(wallAreaPline.ps(i), wallAreaPline.ps(i + 1))
                Else
                    temp = LayerObjectClass.ConstructGraphy(wallAreaPline.ps(i), wallAreaPline.ps(0))
                End If
                ' Only edges that IsParallelObj reports as not parallel to the wall centre line
                ' are kept.
                If Not LayerObjectClass.IsParallelObj(temp, wallMidObj) Then
                    result.Add(temp)
                End If
            Next
        ElseIf TypeOf wallAreaObj Is UnionBlock Then
            Dim wallAreaUnion As UnionBlock = TryCast(wallAreaObj, UnionBlock)
            ' Union members are already separate graphics, so they are tested directly without
            ' rebuilding edges from points.
            For Each gb As GraphicsBlock In wallAreaUnion.data
                If Not LayerObjectClass.IsParallelObj(gb, wallMidObj) Then
                    result.Add(gb)
                End If
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' 获取下表面圈梁边集合
    ''' </summary>
    ''' <param name="wallMidObj">墙中线</param>
    ''' <param name="wallAreaObj">墙面积图形</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNotParallelEdges2(ByVal wallMidObj As GraphicsBlock, ByVal wallAreaObj As GraphicsBlock) As Collection
        ' Uses the same edge extraction as GetNotParallelEdges1 but keeps the opposite set, namely
        ' the edges IsParallelObj reports as parallel to wallMidObj.
        Dim result As New Collection
        If TypeOf wallAreaObj Is PolyLineBlock Then
            Dim wallAreaPline As PolyLineBlock = TryCast(wallAreaObj, PolyLineBlock)
            Dim temp As GraphicsBlock = Nothing
            ' Uses the same closing rule as GetNotParallelEdges1. For n points there are n-1
            ' edges, and the last one runs from ps(n-2) back to ps(0).
            For i As Integer = 0 To wallAreaPline.ps.Length - 2
                If i < wallAreaPline.ps.Length - 2 Then
                    temp = LayerObjectClass.ConstructGraphy(wallAreaPline.ps(i), wallAreaPline.ps(i + 1))
                Else
                    temp = LayerObjectClass.ConstructGraphy(wallAreaPline.ps(i), wallAreaPline.ps(0))
                End If
                ' This condition is the only difference from GetNotParallelEdges1; here parallel
                ' edges are kept instead of dropped.
                If LayerObjectClass.IsParallelObj(temp, wallMidObj) Then
                    result.Add(temp)
                End If
            Next
        ElseIf TypeOf wallAreaObj Is UnionBlock Then
            Dim wallAreaUnion As UnionBlock = TryCast(wallAreaObj, UnionBlock)
            ' Union members that IsParallelObj reports as parallel to the centre line are added
            ' unchanged.
            For Each gb As GraphicsBlock In wallAreaUnion.data
                If LayerObjectClass.IsParallelObj(gb, wallMidObj) Then
                    result.Add(gb)
                End If
            Next
        End If
        ' The result is empty when nothing is parallel or when the graphic type is not handled.
        Return result
    End Function

End Class
