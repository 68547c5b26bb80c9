' Works out the formwork (mould) area of a polygon-shaped girder, the Revit element held in
' curEle, and writes it into a CalcResult; the two CalcGirderMould overloads follow the same flow.
' Each gathers lengths, a side face and top and bottom concrete heights, then asks a first area
' routine for the gross area and a GirderModuleInfo of deductions for intersecting elements. If
' that routine sets isGet, lengths and area are gathered again through the second-variant
' routines, whose GirderModuleInfo replaces the first. The 26 deduction values and the scaled
' gross area go into the formula text, gross minus deductions is added to the result, and the
' collected text segments go to GetDedectionsCheckContent. The wider overload also passes bottom,
' girder-end and other-face options that the narrower one leaves out.
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 计算多边形梁模板
    ''' </summary>
    Private Sub CalcGirderMould(ByVal girderInterElem As GirderModuleInterElem,
                         ByVal isDedParallel1 As Boolean,
                         ByVal isDedParallel2 As Boolean,
                         ByVal isDedParallel3 As Boolean,
                         ByVal isDedUnparallel As Boolean,
                         ByVal isAddBottom As Boolean,
                         ByVal isAddGirderEnd As Boolean,
                         ByVal calcItem As String,
                         ByRef calcResult As CptLib.CalcResult)
        ' Both passes receive this same collection, and it is the one handed to
        ' GetDedectionsCheckContent at the end, so anything the area routines put in it reaches
        ' the check content.
        Dim mouldTextSegs = New Collection
        Dim girderLen As Double = 0
        Dim gjLen = 0.0
        ' otherFaces starts as Nothing and is passed by the same variable to the length routine
        ' and both area routines, so whatever the length call leaves in it is what the area calls
        ' see.
        Dim otherFaces As Collection = Nothing
        Dim sideFace As Autodesk.Revit.DB.Face = Nothing
        Dim topConcretePeriHei = 0.0
        Dim botConcretePeriHei = 0.0
        Dim girdeLeftSideFaces As New List(Of Autodesk.Revit.DB.Face)
        Dim girdeRightSideFaces As New List(Of Autodesk.Revit.DB.Face)
        ' gridInfos is only handed to GetPolygonGirderMBLength2, so it matters only when the
        ' second pass runs.
        Dim gridInfos = New Collection
        '获取多边形梁的模板长度
        GetPolygonGirderMBLength(PubModule.m_app, curEle, girderLen, 0, gjLen, otherFaces, sideFace, topConcretePeriHei, botConcretePeriHei, girdeLeftSideFaces, girdeRightSideFaces)

        '获取多边形梁的模板面积
        Dim isGet As Boolean = False
        ' mouldArea stays 0 unless an area routine writes it back; with 0 the result below only
        ' subtracts the deductions.
        Dim mouldArea = 0.0
        Dim girderIdentInter As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, isAddGirderEnd, otherFaces, girderInterElem, isAddBottom, sideFace, mouldArea, mouldTextSegs, calcItem, isGet)
        ' isGet starts False, so the second pass runs only if the first area routine sets it; the
        ' rerun length call takes gridInfos instead of the left and right face lists, and its
        ' returned GirderModuleInfo replaces the first one.
        If isGet = True Then
            GetPolygonGirderMBLength2(PubModule.m_app, curEle, girderLen, 0, gjLen, otherFaces, sideFace, topConcretePeriHei, botConcretePeriHei, gridInfos)
            girderIdentInter = GetPolygonGirderIntersectMouldArea2(curEle, _
                                                                       isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, isAddGirderEnd, otherFaces, _
                                                                       girderInterElem, isAddBottom, sideFace, mouldArea, mouldTextSegs, calcItem)
        End If
        If isAddBottom = False Then
            gjLen -= botConcretePeriHei
            girderLen -= topConcretePeriHei
        End If
        ' Each of the 26 deductions is formatted with CTDbl, followed by the gross area divided by
        ' 1,000,000; for example, a mouldArea of 2,500,000 shows as 2.5.
        calcResult.formula &= $"({CTDbl(girderIdentInter.interYZZModule)}+{CTDbl(girderIdentInter.interYZLModule)}+{CTDbl(girderIdentInter.interYZQModule)}+{CTDbl(girderIdentInter.interYZNEQModule)}+{CTDbl(girderIdentInter.interYZBModule)}+{CTDbl(girderIdentInter.interYZYTBModule)}+{CTDbl(girderIdentInter.interYZKTBModule)}+{CTDbl(girderIdentInter.interYZLTModule)}+{CTDbl(girderIdentInter.interMTJModule)}+{CTDbl(girderIdentInter.interDLJCModule)}+{CTDbl(girderIdentInter.interJSJModule)}+{CTDbl(girderIdentInter.interJCLModule)}+{CTDbl(girderIdentInter.interTXJCModule)}+{CTDbl(girderIdentInter.interSBJCModule)}+{CTDbl(girderIdentInter.interZMModule)}+{CTDbl(girderIdentInter.interPoleModule)}+{CTDbl(girderIdentInter.interHJDModule)}+{CTDbl(girderIdentInter.interGirderModule)}+{CTDbl(girderIdentInter.interTWallModule)}+{CTDbl(girderIdentInter.interBoardModule)}+{CTDbl(girderIdentInter.interStairsModule)}+{CTDbl(girderIdentInter.interStairsLandingModule)}+{CTDbl(girderIdentInter.interYPModule)}+{CTDbl(girderIdentInter.interTYTGModule)}+{CTDbl(girderIdentInter.interYXModule)}+{CTDbl(girderIdentInter.interLJYModule)}+{CTDbl(mouldArea / 1000 / 1000)}"
        ' The += adds to whatever the caller already holds in result. For example, mouldArea
        ' 2,500,000 with two deductions of 0.3 and 0.2 and the rest 0 adds 2.5 - 0.5 = 2.0.
        calcResult.result += mouldArea / 1000 / 1000 - (girderIdentInter.interYZZModule + girderIdentInter.interYZLModule + girderIdentInter.interYZQModule + girderIdentInter.interYZNEQModule + girderIdentInter.interYZBModule + girderIdentInter.interYZYTBModule + girderIdentInter.interYZKTBModule + girderIdentInter.interYZLTModule + girderIdentInter.interMTJModule + girderIdentInter.interDLJCModule + girderIdentInter.interJSJModule + girderIdentInter.interJCLModule + girderIdentInter.interTXJCModule + girderIdentInter.interSBJCModule + girderIdentInter.interZMModule + girderIdentInter.interPoleModule + girderIdentInter.interHJDModule + girderIdentInter.interGirderModule + girderIdentInter.interTWallModule + girderIdentInter.interBoardModule + girderIdentInter.interStairsModule + girderIdentInter.interStairsLandingModule + girderIdentInter.interYPModule + girderIdentInter.interTYTGModule + girderIdentInter.interYXModule + girderIdentInter.interLJYModule)
        ' Hands the collected segments, the current type from MemoryProperDataClass.CurType, the
        ' item name and the same calcResult on, so calcResult must already hold this girder's
        ' totals.
        Me.GetDedectionsCheckContent(curEle, mouldTextSegs, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' Narrower overload with no bottom, girder-end or other-face options, and no adjustment of the
    ''' lengths by the concrete heights.
    ''' </summary>
    Private Sub CalcGirderMould(ByVal girderInterElem As GirderModuleInterElem,
                         ByVal isDedParallel1 As Boolean,
                         ByVal isDedParallel2 As Boolean,
                         ByVal isDedParallel3 As Boolean,
                         ByVal isDedUnparallel As Boolean,
                         ByVal calcItem As String,
                         ByRef calcResult As CptLib.CalcResult)
        Dim mouldTextSegs = New Collection
        Dim girderLen As Double = 0
        Dim gjLen = 0.0
        Dim sideFace As Autodesk.Revit.DB.Face = Nothing
        Dim topConcretePeriHei = 0.0
        Dim botConcretePeriHei = 0.0
        Dim girdeLeftSideFaces As New List(Of Autodesk.Revit.DB.Face)
        Dim girdeRightSideFaces As New List(Of Autodesk.Revit.DB.Face)
        Dim gridInfos = New Collection
        '获取多边形梁的模板长度
        GetPolygonGirderMBLength(PubModule.m_app, curEle, girderLen, 0, gjLen, New Collection, sideFace, topConcretePeriHei, botConcretePeriHei, girdeLeftSideFaces, girdeRightSideFaces)

        '获取多边形梁的模板面积
        Dim isGet As Boolean = False
        Dim mouldArea = 0.0
        ' This area routine overload takes sideFace before girderInterElem and has no otherFaces
        ' argument, so only the side face links it to the length call.
        Dim girderIdentInter As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, sideFace, girderInterElem, mouldTextSegs, calcItem, isGet)
        If isGet Then
            ' A new empty Collection is passed again here, as in the first length call, so nothing
            ' gathered in one call's collection carries over to another.
            GetPolygonGirderMBLength2(PubModule.m_app, curEle, girderLen, 0, gjLen, New Collection, sideFace, topConcretePeriHei, botConcretePeriHei, gridInfos)
            girderIdentInter = GetPolygonGirderIntersectMouldArea2(curEle, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, sideFace, girderInterElem, mouldTextSegs, calcItem)
        End If
        ' Same formula layout as the wider overload: the 26 deductions, then the gross area
        ' divided by 1,000,000.
        calcResult.formula &= $"({CTDbl(girderIdentInter.interYZZModule)}+{CTDbl(girderIdentInter.interYZLModule)}+{CTDbl(girderIdentInter.interYZQModule)}+{CTDbl(girderIdentInter.interYZNEQModule)}+{CTDbl(girderIdentInter.interYZBModule)}+{CTDbl(girderIdentInter.interYZYTBModule)}+{CTDbl(girderIdentInter.interYZKTBModule)}+{CTDbl(girderIdentInter.interYZLTModule)}+{CTDbl(girderIdentInter.interMTJModule)}+{CTDbl(girderIdentInter.interDLJCModule)}+{CTDbl(girderIdentInter.interJSJModule)}+{CTDbl(girderIdentInter.interJCLModule)}+{CTDbl(girderIdentInter.interTXJCModule)}+{CTDbl(girderIdentInter.interSBJCModule)}+{CTDbl(girderIdentInter.interZMModule)}+{CTDbl(girderIdentInter.interPoleModule)}+{CTDbl(girderIdentInter.interHJDModule)}+{CTDbl(girderIdentInter.interGirderModule)}+{CTDbl(girderIdentInter.interTWallModule)}+{CTDbl(girderIdentInter.interBoardModule)}+{CTDbl(girderIdentInter.interStairsModule)}+{CTDbl(girderIdentInter.interStairsLandingModule)}+{CTDbl(girderIdentInter.interYPModule)}+{CTDbl(girderIdentInter.interTYTGModule)}+{CTDbl(girderIdentInter.interYXModule)}+{CTDbl(girderIdentInter.interLJYModule)}+{CTDbl(mouldArea / 1000 / 1000)}"
        ' Adds gross area over 1,000,000 minus the 26 deductions to the existing result, the same
        ' arithmetic as the wider overload.
        calcResult.result += mouldArea / 1000 / 1000 - (girderIdentInter.interYZZModule + girderIdentInter.interYZLModule + girderIdentInter.interYZQModule + girderIdentInter.interYZNEQModule + girderIdentInter.interYZBModule + girderIdentInter.interYZYTBModule + girderIdentInter.interYZKTBModule + girderIdentInter.interYZLTModule + girderIdentInter.interMTJModule + girderIdentInter.interDLJCModule + girderIdentInter.interJSJModule + girderIdentInter.interJCLModule + girderIdentInter.interTXJCModule + girderIdentInter.interSBJCModule + girderIdentInter.interZMModule + girderIdentInter.interPoleModule + girderIdentInter.interHJDModule + girderIdentInter.interGirderModule + girderIdentInter.interTWallModule + girderIdentInter.interBoardModule + girderIdentInter.interStairsModule + girderIdentInter.interStairsLandingModule + girderIdentInter.interYPModule + girderIdentInter.interTYTGModule + girderIdentInter.interYXModule + girderIdentInter.interLJYModule)
        ' The check content is built after result and formula are updated, with the same arguments
        ' as in the wider overload.
        Me.GetDedectionsCheckContent(curEle, mouldTextSegs, ElevationLib.MemoryProperDataClass.CurType, calcItem, calcResult)
    End Sub

End Class
